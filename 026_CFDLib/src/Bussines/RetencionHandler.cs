/*
 * Builds a withholding receipt (retenciones) as UTF-8 XML from a RetencionesEntity. It also
 * produces the pipe-delimited original chain (cadena original) that the optional seal signs, and
 * it cancels issued receipts by UUID through external SOAP clients. GeneraFacturaEx drives issuing
 * in a fixed order: it checks certificate expiry, fills the header fields, shifts the date, cleans
 * text with VerificaCaracteresEspeciales, builds the chain with GeneraCadena, optionally signs it,
 * then calls generateXML and can save the file. generateXML and GeneraCadena read the same entity
 * and must agree on which supplements appear. Both treat -1 as "amount absent" and both use a
 * per-type key-field test, which ComplementoTieneClave repeats for the chain.
 */
using System;
using System.Collections.Generic;
using CFDLib.CFDISolucionFactibleTest;
using CFDLib.CFDISolucionFactible;
using CFDLib.CFDIInvoiceOne;
using CFDLib.Entities.Retenciones;
using System.Text;
using System.Xml;
using System.IO;

namespace CFDLib.Bussines
{
    /// <summary>
    /// Holds one piece of shared state, the _fields list. GeneraCadena replaces it at the start of
    /// every call, and AddToList appends to it, so its contents belong to whichever GeneraCadena
    /// call is running. Every other method works only on its arguments and locals.
    /// </summary>
    public class RetencionHandler
    {

        //Variable para generar la cadena original
        List<String> _fields;

        #region generateXML
        /// <summary>
        /// Método que genera el CFDI a partir de los parámetros enviados
        /// </summary>
        /// <returns>Un arreglo de bytes que representa al CFDI</returns>
        public byte[] generateXML(Entities.Retenciones.RetencionesEntity retencion, short CantidadDecimales)
        {
            //Variable para cantidad decimales
            string DecimalesCFD = string.Format("N{0}", CantidadDecimales);
            // DecimalesCFD, built just above, is a .NET "N" numeric format string, for example
            // "N2" when CantidadDecimales is 2. "N" inserts group separators, which is why every
            // amount below is passed through Replace(",", ""). In a culture that groups with
            // commas and uses a dot for decimals, 1234.5M becomes "1,234.50" and then "1234.50".
            XmlTextWriter myXmlTextWriter;
            byte[] aux;
            MemoryStream mem;
            // Becomes true as soon as the supplement list has any entries, whether or not any
            // entry later passes its key check. The Complemento wrapper element near the end is
            // written only when this is true.
            bool complementoDefinido = false;
            //Definimos las variables para saber si ya se agrego la dirección del complemento al xml
            bool tienecomp_arrendamientoenfideicomiso = false;
            // There is one flag per supplement type, set in the first pass over the list when that
            // type's namespace has been declared on the root. The second pass reads the same flags
            // to decide whether to write each entry, which keeps the declared namespaces and the
            // written elements in step.
            bool tienecomp_dividendos = false;
            bool tienecomp_enajenaciondeacciones = false;
            bool tienecomp_fideicomisonoempresarial = false;
            bool tienecomp_intereses = false;
            bool tienecomp_intereseshipotecarios = false;
            bool tienecomp_operacionesconderivados = false;
            bool tienecomp_pagosaextranjeros = false;
            bool tienecomp_planesderetiro = false;
            bool tienecomp_premios = false;
            bool tienecomp_sectorfinanciero = false;
            // scriptCompl starts as a single space so that each appended location pair is
            // separated from the base schema location. Every pair ends in a trailing space.
            string scriptCompl = " ";
            try
            {
                // The whole document is built in this in-memory stream. Its bytes are copied out
                // only after the writer is closed, so nothing reaches the caller until the
                // document is complete.
                mem = new MemoryStream();
                // The encoding passed here is the one that WriteStartDocument declares in the XML
                // prolog and uses for the output bytes.
                myXmlTextWriter = new XmlTextWriter(mem, Encoding.UTF8);
                myXmlTextWriter.WriteStartDocument();
                // Indentation only changes the whitespace between elements. The cadena original is
                // built from the entity by GeneraCadena, not from this text, so formatting has no
                // effect on the seal.
                myXmlTextWriter.Formatting = Formatting.Indented;
                //Escribimos el nodo del comprobante
                myXmlTextWriter.WriteStartElement("retenciones:Retenciones");

                // Namespace declarations are written as ordinary attributes of the root. An
                // XmlTextWriter can only add attributes while the start tag is still open, so
                // every declaration, including each supplement's, has to be written before the
                // first child element.
                myXmlTextWriter.WriteStartAttribute("xmlns:retenciones");
                myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1");
                myXmlTextWriter.WriteEndAttribute();

                // Declares the xsi prefix because the xsi:schemaLocation attribute below uses it.
                myXmlTextWriter.WriteStartAttribute("xmlns:xsi");
                myXmlTextWriter.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                myXmlTextWriter.WriteEndAttribute();

                // This is the first of two passes over the supplement list. It only declares
                // namespaces and collects schema-location pairs, because these must be on the root
                // start tag before Emisor and the other children are written. The second pass,
                // inside the Complemento element, writes the entries themselves.
                if (retencion.Complementos != null)
                {
                    // An empty list leaves complementoDefinido false, so no Complemento element is
                    // written at all. A non-empty list in which no entry passes its key check
                    // still produces an empty Complemento element later.
                    if (retencion.Complementos.Count > 0)
                    {
                        complementoDefinido = true;
                        // Namespaces are declared in the order in which the first qualifying entry
                        // of each type appears in the list. For example, a list ordered Premios
                        // then Intereses declares premios before intereses.
                        foreach (var comp in retencion.Complementos)
                        {
                            // Each case casts the entry to the concrete class for its Tipo, so an
                            // entry whose Tipo does not match its class throws
                            // InvalidCastException. A Tipo with no case here adds no declaration.
                            switch (comp.Tipo)
                            {
                                case RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                    // The flag guard makes only the first qualifying entry of a
                                    // type declare its namespace. A second identical xmlns
                                    // attribute on the same element would make the document not
                                    // well-formed.
                                    if (!tienecomp_arrendamientoenfideicomiso)
                                    {
                                        Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity complemento = (Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity)comp;
                                        // PagProvEfecPorFiduc is this type's key field. A value of
                                        // -1 means it was not supplied, so the type is not
                                        // declared, and its entries are not written in the second
                                        // pass unless another arrendamiento entry does pass this
                                        // check.
                                        if (complemento.PagProvEfecPorFiduc != -1M)
                                        {
                                            tienecomp_arrendamientoenfideicomiso = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:arrendamientoenfideicomiso");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso");
                                            // Each appended pair is a namespace followed by its
                                            // schema file, and ends in a space. With two
                                            // supplements, scriptCompl becomes " nsA xsdA nsB xsdB
                                            // " and is later appended to the base pair.
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso/arrendamientoenfideicomiso.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.DIVIDENDOS:
                                    if (!tienecomp_dividendos)
                                    {
                                        Entities.Retenciones.Complemento.DividendosEntity complemento = (Entities.Retenciones.Complemento.DividendosEntity)comp;
                                        // Dividendos qualifies through either of two children: a
                                        // DividOUtil with a non-empty CveTipDivOUtil, or a
                                        // Remanente whose ProporcionRem is not -1. Either one is
                                        // enough.
                                        if ((complemento.DividOUtil != null && !string.IsNullOrEmpty(complemento.DividOUtil.CveTipDivOUtil))
                                        || (complemento.Remanente != null && complemento.Remanente.ProporcionRem!=-1M))
                                        {
                                            tienecomp_dividendos = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:dividendos");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos/dividendos.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES:
                                    if (!tienecomp_enajenaciondeacciones)
                                    {
                                        Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity complemento = (Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity)comp;
                                        // ContratoIntermediacion is the key field here. Null or
                                        // empty means no declaration for this type.
                                        if (!string.IsNullOrEmpty(complemento.ContratoIntermediacion))
                                        {
                                            tienecomp_enajenaciondeacciones = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:enajenaciondeacciones");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones/enajenaciondeacciones.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                    if (!tienecomp_fideicomisonoempresarial)
                                    {
                                        Entities.Retenciones.Complemento.FideicomisonoempresarialEntity complemento = (Entities.Retenciones.Complemento.FideicomisonoempresarialEntity)comp;
                                        // The key test for this type only checks that
                                        // DeduccOSalidas exists. IngresosOEntradas and
                                        // RetEfectFideicomiso play no part in the decision.
                                        if (complemento.DeduccOSalidas != null)
                                        {
                                            tienecomp_fideicomisonoempresarial = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:fideicomisonoempresarial");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial/fideicomisonoempresarial.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.INTERESES:
                                    if (!tienecomp_intereses)
                                    {
                                        Entities.Retenciones.Complemento.InteresesEntity complemento = (Entities.Retenciones.Complemento.InteresesEntity)comp;
                                        // SistFinanciero being non-empty is the key for the
                                        // intereses supplement.
                                        if (!string.IsNullOrEmpty(complemento.SistFinanciero))
                                        {
                                            tienecomp_intereses = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:intereses");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereses");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereses http://www.sat.gob.mx/esquemas/retencionpago/1/intereses/intereses.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS:
                                    if (!tienecomp_intereseshipotecarios)
                                    {
                                        Entities.Retenciones.Complemento.IntereseshipotecariosEntity complemento = (Entities.Retenciones.Complemento.IntereseshipotecariosEntity)comp;
                                        // CreditoDeInstFinanc being non-empty is the key for the
                                        // mortgage-interest supplement.
                                        if (!string.IsNullOrEmpty(complemento.CreditoDeInstFinanc))
                                        {
                                            tienecomp_intereseshipotecarios = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:intereseshipotecarios");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios/intereseshipotecarios.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                    if (!tienecomp_operacionesconderivados)
                                    {
                                        Entities.Retenciones.Complemento.OperacionesconderivadosEntity complemento = (Entities.Retenciones.Complemento.OperacionesconderivadosEntity)comp;
                                        // The derivatives supplement uses an amount as its key, so
                                        // only the -1 sentinel excludes it. A value of zero still
                                        // qualifies.
                                        if (complemento.MontGanAcum!=-1M)
                                        {
                                            tienecomp_operacionesconderivados = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:operacionesconderivados");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados/operacionesconderivados.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS:
                                    if (!tienecomp_pagosaextranjeros)
                                    {
                                        Entities.Retenciones.Complemento.PagosaextranjerosEntity complemento = (Entities.Retenciones.Complemento.PagosaextranjerosEntity)comp;
                                        // EsBenefEfectDelCobro being non-empty is the key. Neither
                                        // NoBeneficiario nor Beneficiario is checked at this
                                        // point.
                                        if (!string.IsNullOrEmpty(complemento.EsBenefEfectDelCobro))
                                        {
                                            tienecomp_pagosaextranjeros = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:pagosaextranjeros");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros/pagosaextranjeros.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO:
                                    if (!tienecomp_planesderetiro)
                                    {
                                        Entities.Retenciones.Complemento.PlanesderetiroEntity complemento = (Entities.Retenciones.Complemento.PlanesderetiroEntity)comp;
                                        // SistemaFinanc being non-empty is the key for the
                                        // retirement-plan supplement.
                                        if (!string.IsNullOrEmpty(complemento.SistemaFinanc))
                                        {
                                            tienecomp_planesderetiro = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:planesderetiro");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro/planesderetiro.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.PREMIOS:
                                    if (!tienecomp_premios)
                                    {
                                        Entities.Retenciones.Complemento.PremiosEntity complemento = (Entities.Retenciones.Complemento.PremiosEntity)comp;
                                        // EntidadFederativa being non-empty is the key for the
                                        // prizes supplement.
                                        if (!string.IsNullOrEmpty(complemento.EntidadFederativa))
                                        {
                                            tienecomp_premios = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:premios");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/premios");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/premios http://www.sat.gob.mx/esquemas/retencionpago/1/premios/premios.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                                case RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO:
                                    if (!tienecomp_sectorfinanciero)
                                    {
                                        Entities.Retenciones.Complemento.SectorFinancieroEntity complemento = (Entities.Retenciones.Complemento.SectorFinancieroEntity)comp;
                                        // IdFideicom being non-empty is the key for the
                                        // financial-sector supplement.
                                        if (!string.IsNullOrEmpty(complemento.IdFideicom))
                                        {
                                            tienecomp_sectorfinanciero = true;
                                            myXmlTextWriter.WriteStartAttribute("xmlns:sectorfinanciero");
                                            myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero");
                                            scriptCompl += "http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero/sectorfinanciero.xsd ";
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
                // Written after every xmlns attribute and still before any child element, so that
                // it stays on the root start tag.
                myXmlTextWriter.WriteStartAttribute("xsi:schemaLocation");
                // When no supplement qualified, scriptCompl is still the single starting space,
                // and this turns it into "" so that the attribute holds only the base pair with no
                // trailing space. When supplements did qualify, the value keeps its leading
                // separator and its trailing space.
                scriptCompl = string.IsNullOrWhiteSpace(scriptCompl) ? "" : scriptCompl;
                // The result is the base namespace and schema, followed by each supplement pair.
                // For one qualifying supplement the value is "base baseXsd nsX xsdX ", including
                // the final space left by the append above.
                myXmlTextWriter.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1 http://www.sat.gob.mx/esquemas/retencionpago/1/retencionpagov1.xsd" + scriptCompl);
                myXmlTextWriter.WriteEndAttribute();
                #region Comprobante
                //Escribimos los datos obtenidos de la entidad de retenciones a nuestro XML
                if (!string.IsNullOrEmpty(retencion.Retenciones.Version))
                {
                    // Root attributes are written only when non-empty, and each value is trimmed.
                    // GeneraFacturaEx sets Version to "1.0" before this method runs.
                    myXmlTextWriter.WriteStartAttribute("Version");
                    myXmlTextWriter.WriteString(retencion.Retenciones.Version.Trim());
                    myXmlTextWriter.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.CveRetenc))
                {
                    // CveRetenc is also the fifth field of the cadena original, so trimming it
                    // here matches AddToList, which trims as well.
                    myXmlTextWriter.WriteStartAttribute("CveRetenc");
                    myXmlTextWriter.WriteString(retencion.Retenciones.CveRetenc.Trim());
                    myXmlTextWriter.WriteEndAttribute();

                }
                
                if (!string.IsNullOrEmpty(retencion.Retenciones.FolioInt))
                {
                    // GeneraFacturaEx fills FolioInt from Folios.NextFolio, so in that path it is
                    // a number rendered as text.
                    myXmlTextWriter.WriteStartAttribute("FolioInt");
                    myXmlTextWriter.WriteString(retencion.Retenciones.FolioInt.Trim());
                    myXmlTextWriter.WriteEndAttribute();
                }

                if(!string.IsNullOrEmpty(retencion.Retenciones.FechaFormatted))
                {
                    // The date is taken from FechaFormatted, not from the FechaExp DateTime, so
                    // whatever text that property yields is what appears here.
                    myXmlTextWriter.WriteStartAttribute("FechaExp");
                    // A fixed "-06:00" offset is appended after trimming. GeneraCadena appends the
                    // same suffix, so the chain and the XML carry the same text.
                    myXmlTextWriter.WriteString(retencion.Retenciones.FechaFormatted.Trim()+ "-06:00");
                    myXmlTextWriter.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.DescRetenc))
                {
                    myXmlTextWriter.WriteStartAttribute("DescRetenc");
                    myXmlTextWriter.WriteString(retencion.Retenciones.DescRetenc.Trim());
                    myXmlTextWriter.WriteEndAttribute();

                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.Cert))
                {
                    // The certificate data goes into the XML only. GeneraCadena does not add Cert
                    // to the chain.
                    myXmlTextWriter.WriteStartAttribute("Cert");
                    myXmlTextWriter.WriteString(retencion.Retenciones.Cert.Trim());
                    myXmlTextWriter.WriteEndAttribute();

                }
               
                if (!string.IsNullOrEmpty(retencion.Retenciones.NumCert))
                {
                    // NumCert comes from Certificado.SerialNumber in GeneraFacturaEx and is the
                    // second field of the chain.
                    myXmlTextWriter.WriteStartAttribute("NumCert");
                    myXmlTextWriter.WriteString(retencion.Retenciones.NumCert.Trim());
                    myXmlTextWriter.WriteEndAttribute();
                }
                
                if (!string.IsNullOrEmpty(retencion.Retenciones.Sello))
                {
                    // Sello is filled only when Configuration.SellarComprobante is true. Otherwise
                    // it stays as the entity held it, and if that is empty the attribute is left
                    // out.
                    myXmlTextWriter.WriteStartAttribute("Sello");
                    myXmlTextWriter.WriteString(retencion.Retenciones.Sello.Trim());
                    myXmlTextWriter.WriteEndAttribute();

                }
                #endregion

                #region Emisor
                //Escribimos el nodo del emisor
                if (retencion.Emisor != null && !String.IsNullOrEmpty(retencion.Emisor.RFCEmisor))
                {
                    // The outer condition already requires a non-empty RFCEmisor, so the RFCEmisor
                    // check just below always passes inside this block. A null Emisor or an empty
                    // RFC skips the whole element.
                    myXmlTextWriter.WriteStartElement("retenciones:Emisor");

                    // escribimos el atributo rfc
                    if (!string.IsNullOrEmpty(retencion.Emisor.RFCEmisor))
                    {
                        myXmlTextWriter.WriteStartAttribute("RFCEmisor");
                        myXmlTextWriter.WriteString(retencion.Emisor.RFCEmisor.Trim());
                        myXmlTextWriter.WriteEndAttribute();
                    }

                    // escribimos el atributo nombre
                    if (!string.IsNullOrEmpty(retencion.Emisor.NomDenRazSocE))
                    {
                        myXmlTextWriter.WriteStartAttribute("NomDenRazSocE");
                        myXmlTextWriter.WriteString(retencion.Emisor.NomDenRazSocE.Trim());
                        myXmlTextWriter.WriteEndAttribute();
                    }

                    // escribimos el atributo curp
                    if (!string.IsNullOrEmpty(retencion.Emisor.CURPE))
                    {
                        myXmlTextWriter.WriteStartAttribute("CURPE");
                        myXmlTextWriter.WriteString(retencion.Emisor.CURPE.Trim());
                        myXmlTextWriter.WriteEndAttribute();
                    }

                    myXmlTextWriter.WriteEndElement();
                }
                #endregion

                #region Receptor
                ////Escribimos el nodo del receptor
                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    // The Receptor element is written only when Nacionalidad is non-empty, and the
                    // same condition gates the receptor fields in GeneraCadena.
                    myXmlTextWriter.WriteStartElement("retenciones:Receptor");

                    // escribimos el atributo nacionalidad
                    if (!string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                    {
                        myXmlTextWriter.WriteStartAttribute("Nacionalidad");
                        myXmlTextWriter.WriteString(retencion.Receptor.Nacionalidad.Trim());
                        myXmlTextWriter.WriteEndAttribute();
                    }

                    // The comparison trims and upper-cases first. "nacional " therefore selects
                    // the Nacional branch, and any other non-empty value, such as "EXTRANJERO",
                    // selects Extranjero.
                    if(string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()))
                    {
                        // If Nacional is null, the Receptor element ends up holding only the
                        // Nacionalidad attribute.
                        if (retencion.Receptor.Nacional != null)
                        {
                            myXmlTextWriter.WriteStartElement("retenciones:Nacional");

                            // escribimos el atributo rfc
                            myXmlTextWriter.WriteStartAttribute("RFCRecep");
                            // RFCRecep is written without an emptiness check and Trim is called on
                            // it, so it must be non-null whenever Nacional is set.
                            myXmlTextWriter.WriteString(retencion.Receptor.Nacional.RFCRecep.Trim());
                            myXmlTextWriter.WriteEndAttribute();

                            // escribimos el atributo nombre
                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.NomDenRazSocR))
                            {
                                myXmlTextWriter.WriteStartAttribute("NomDenRazSocR");
                                myXmlTextWriter.WriteString(retencion.Receptor.Nacional.NomDenRazSocR.Trim());
                                myXmlTextWriter.WriteEndAttribute();
                            }

                            // escribimos el atributo curp
                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.CURPR))
                            {
                                myXmlTextWriter.WriteStartAttribute("CURPR");
                                myXmlTextWriter.WriteString(retencion.Receptor.Nacional.CURPR.Trim());
                                myXmlTextWriter.WriteEndAttribute();
                            }

                            myXmlTextWriter.WriteEndElement();
                        }
                    }
                    else
                    {
                        // Any Nacionalidad other than NACIONAL lands here. A null Extranjero
                        // leaves Receptor with only its Nacionalidad attribute.
                        if (retencion.Receptor.Extranjero != null)
                        {
                            myXmlTextWriter.WriteStartElement("retenciones:Extranjero");

                            // escribimos el atributo numero de registro de identidad tributaria
                            if (!string.IsNullOrEmpty(retencion.Receptor.Extranjero.NumRegIdTrib))
                            {
                                myXmlTextWriter.WriteStartAttribute("NumRegIdTrib");
                                myXmlTextWriter.WriteString(retencion.Receptor.Extranjero.NumRegIdTrib.Trim());
                                myXmlTextWriter.WriteEndAttribute();
                            }

                            // escribimos el atributo nombre
                            myXmlTextWriter.WriteStartAttribute("NomDenRazSocR");
                            // The foreign receptor's name is written unconditionally and trimmed,
                            // so it must be non-null when Extranjero is set. NumRegIdTrib above is
                            // optional.
                            myXmlTextWriter.WriteString(retencion.Receptor.Extranjero.NomDenRazSocR.Trim());
                            myXmlTextWriter.WriteEndAttribute();

                            myXmlTextWriter.WriteEndElement();
                        }
                    }
                    //Cerramos el nodo de Receptor
                    myXmlTextWriter.WriteEndElement();
                }
                #endregion Receptor

                #region Periodo
                ////Escribimos el nodo de periodo
                if(retencion.Periodo!=null)
                {
                    // All three period attributes are written whenever Periodo exists, each using
                    // the value's default ToString.
                    myXmlTextWriter.WriteStartElement("retenciones:Periodo");

                    //Escribimos el atributo mesIni
                    myXmlTextWriter.WriteStartAttribute("MesIni");
                    myXmlTextWriter.WriteString(retencion.Periodo.MesIni.ToString().Trim());
                    myXmlTextWriter.WriteEndAttribute();

                    //Escribimos el atributo mesFin
                    myXmlTextWriter.WriteStartAttribute("MesFin");
                    myXmlTextWriter.WriteString(retencion.Periodo.MesFin.ToString().Trim());
                    myXmlTextWriter.WriteEndAttribute();

                    //Escribimos el atributo ejercicio
                    myXmlTextWriter.WriteStartAttribute("Ejerc");
                    myXmlTextWriter.WriteString(retencion.Periodo.Ejerc.ToString().Trim());
                    myXmlTextWriter.WriteEndAttribute();

                    //Cerramos el nodo Periodo
                    myXmlTextWriter.WriteEndElement();
                }
                #endregion

                #region Totales
                ////Escribimos el nodo de Totales
                if(retencion.Totales!=null)
                {
                    myXmlTextWriter.WriteStartElement("retenciones:Totales");

                    // The four totals are always written when Totales exists, with no check for
                    // the -1 sentinel here. The attribute names start in lower case, unlike most
                    // attributes in this document.
                    myXmlTextWriter.WriteStartAttribute("montoTotOperacion");
                    // The format and comma removal give, for 1500M with two decimals in a
                    // comma-grouping culture, "1,500.00" and then "1500.00".
                    myXmlTextWriter.WriteString(retencion.Totales.MontoTotOperacion.ToString(DecimalesCFD).Replace(",", ""));
                    myXmlTextWriter.WriteEndAttribute();

                    myXmlTextWriter.WriteStartAttribute("montoTotGrav");
                    myXmlTextWriter.WriteString(retencion.Totales.MontoTotGrav.ToString(DecimalesCFD).Replace(",", ""));
                    myXmlTextWriter.WriteEndAttribute();

                    myXmlTextWriter.WriteStartAttribute("montoTotExent");
                    myXmlTextWriter.WriteString(retencion.Totales.MontoTotExent.ToString(DecimalesCFD).Replace(",", ""));
                    myXmlTextWriter.WriteEndAttribute();

                    myXmlTextWriter.WriteStartAttribute("montoTotRet");
                    myXmlTextWriter.WriteString(retencion.Totales.MontTotRet.ToString(DecimalesCFD).Replace(",", ""));
                    myXmlTextWriter.WriteEndAttribute();

                    // One ImpRetenidos element is written per list entry, in list order. A null or
                    // empty list writes none.
                    if(retencion.Totales.ImpuestosRetenidos!=null)
                    {
                        if(retencion.Totales.ImpuestosRetenidos.Count>0)
                        {
                            foreach(Entities.Retenciones.ImpRetenidos impretenido in retencion.Totales.ImpuestosRetenidos)
                            {
                                myXmlTextWriter.WriteStartElement("retenciones:ImpRetenidos");

                                myXmlTextWriter.WriteStartAttribute("TipoPagoRet");
                                // TipoPagoRet and MontoRet are written for every entry, and
                                // TipoPagoRet is trimmed, so it must be non-null.
                                myXmlTextWriter.WriteString(impretenido.TipoPagoRet.Trim());
                                myXmlTextWriter.WriteEndAttribute();

                                myXmlTextWriter.WriteStartAttribute("montoRet");
                                myXmlTextWriter.WriteString(impretenido.MontoRet.ToString(DecimalesCFD).Replace(",", "").Trim());
                                myXmlTextWriter.WriteEndAttribute();

                                // BaseRet is optional: -1 leaves the attribute out.
                                if(impretenido.BaseRet!= -1M)
                                {
                                    myXmlTextWriter.WriteStartAttribute("BaseRet");
                                    myXmlTextWriter.WriteString(impretenido.BaseRet.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();
                                }

                                // Impuesto is optional and left out when null or empty.
                                if(!string.IsNullOrEmpty(impretenido.Impuesto))
                                {
                                    myXmlTextWriter.WriteStartAttribute("Impuesto");
                                    myXmlTextWriter.WriteString(impretenido.Impuesto.Trim());
                                    myXmlTextWriter.WriteEndAttribute();
                                }

                                myXmlTextWriter.WriteEndElement();
                            }
                        }
                    }

                    myXmlTextWriter.WriteEndElement();
                }
                #endregion

                #region Complemento
                //Escribimos el nodo de complementos
                if (complementoDefinido)
                {
                    // This wrapper holds the second pass. It exists whenever the list was
                    // non-empty, even if every type flag is false.
                    myXmlTextWriter.WriteStartElement("retenciones:Complemento");

                    #region Complemento Arrendamiento
                    // Recorremos la coleccin de complementos
                    foreach (Entities.Retenciones.Complemento.IComplementoEntity complemento in retencion.Complementos)
                    {
                        // Second pass, over the same list. Each case writes only when its
                        // first-pass flag is true, so entries without a key field are skipped in
                        // the XML. GeneraCadena skips them the same way.
                        switch (complemento.Tipo)
                        {
                            // Flags are per type, not per entry. Once any entry of a type passed
                            // its key check in the first pass, every entry of that type in the
                            // list is written here, including ones without a key field.
                            // GeneraCadena follows the same per-type rule through
                            // ComplementoTieneClave, so both outputs include the same entries in
                            // the same order.
                            case RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity arrendamiento = (Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity)complemento;
                                #region Atributos
                                if (tienecomp_arrendamientoenfideicomiso)
                                {
                                    // The element is written inside its own declared namespace
                                    // prefix. Version is trimmed without a check, so it must be
                                    // non-null for any entry that is written.
                                    myXmlTextWriter.WriteStartElement("arrendamientoenfideicomiso:Arrendamientoenfideicomiso");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(arrendamiento.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("PagProvEfecPorFiduc");
                                    // The key amount and the next two amounts are written without
                                    // a sentinel check. A -1 in RendimFideicom or DeduccCorresp
                                    // would appear here formatted as a number.
                                    myXmlTextWriter.WriteString(arrendamiento.PagProvEfecPorFiduc.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("RendimFideicom");
                                    myXmlTextWriter.WriteString(arrendamiento.RendimFideicom.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("DeduccCorresp");
                                    myXmlTextWriter.WriteString(arrendamiento.DeduccCorresp.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    // The remaining three amounts are optional, and -1 leaves each
                                    // one out.
                                    if (arrendamiento.MontTotRet!=-1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotRet");
                                        myXmlTextWriter.WriteString(arrendamiento.MontTotRet.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    if (arrendamiento.MontResFiscDistFibras!=-1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontResFiscDistFibras");
                                        myXmlTextWriter.WriteString(arrendamiento.MontResFiscDistFibras.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    if (arrendamiento.MontOtrosConceptDistr != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontOtrosConceptDistr");
                                        myXmlTextWriter.WriteString(arrendamiento.MontOtrosConceptDistr.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    // The description is optional and is written only when
                                    // non-empty.
                                    if (!string.IsNullOrEmpty(arrendamiento.DescrMontOtrosConceptDistr))
                                    {
                                        myXmlTextWriter.WriteStartAttribute("DescrMontOtrosConceptDistr");
                                        myXmlTextWriter.WriteString(arrendamiento.DescrMontOtrosConceptDistr.Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.DIVIDENDOS:
                                Entities.Retenciones.Complemento.DividendosEntity dividendo = (Entities.Retenciones.Complemento.DividendosEntity)complemento;
                                #region Atributos
                                if (tienecomp_dividendos)
                                {
                                    // The Version attribute is always present. The DividOUtil and
                                    // Remanente children are each decided separately below.
                                    myXmlTextWriter.WriteStartElement("dividendos:Dividendos");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(dividendo.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    // The same test as the first pass's key check. An entry
                                    // written only because another dividendos entry qualified may
                                    // have neither child and end up as a bare Dividendos element
                                    // with just Version.
                                    if(dividendo.DividOUtil!=null && !string.IsNullOrEmpty(dividendo.DividOUtil.CveTipDivOUtil))
                                    {
                                        myXmlTextWriter.WriteStartElement("dividendos:DividOUtil");

                                        myXmlTextWriter.WriteStartAttribute("CveTipDivOUtil");
                                        myXmlTextWriter.WriteString(dividendo.DividOUtil.CveTipDivOUtil.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        // Each DividOUtil amount except the required
                                        // TipoSocDistrDiv text is optional, and -1 omits it.
                                        if (dividendo.DividOUtil.MontISRAcredRetMexico != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontISRAcredRetMexico");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontISRAcredRetMexico.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                        }

                                        if (dividendo.DividOUtil.MontISRAcredRetExtranjero != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontISRAcredRetExtranjero");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontISRAcredRetExtranjero.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                        }

                                        if (dividendo.DividOUtil.MontRetExtDivExt != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontRetExtDivExt");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontRetExtDivExt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                        }
                                        // TipoSocDistrDiv is trimmed unconditionally, so it must
                                        // be set whenever DividOUtil is written.
                                        myXmlTextWriter.WriteStartAttribute("TipoSocDistrDiv");
                                        myXmlTextWriter.WriteString(dividendo.DividOUtil.TipoSocDistrDiv.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        if (dividendo.DividOUtil.MontISRAcredNal != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontISRAcredNal");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontISRAcredNal.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();
                                        }
                                        if (dividendo.DividOUtil.MontDivAcumNal != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontDivAcumNal");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontDivAcumNal.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                        }
                                        if (dividendo.DividOUtil.MontDivAcumExt != -1M)
                                        {
                                            myXmlTextWriter.WriteStartAttribute("MontDivAcumExt");
                                            myXmlTextWriter.WriteString(dividendo.DividOUtil.MontDivAcumExt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                        }


                                        myXmlTextWriter.WriteEndElement();

                                    }

                                    
                                    // Remanente is written only with a real proportion. A
                                    // Remanente object holding -1 produces no element.
                                    if (dividendo.Remanente != null && dividendo.Remanente.ProporcionRem != -1M)
                                    {
                                        myXmlTextWriter.WriteStartElement("dividendos:Remanente");

                                        myXmlTextWriter.WriteStartAttribute("ProporcionRem");
                                        myXmlTextWriter.WriteString(dividendo.Remanente.ProporcionRem.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES:
                                Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity enajeacciones = (Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity)complemento;
                                #region Atributos
                                if (tienecomp_enajenaciondeacciones)
                                {
                                    // All four attributes are required here, and the two text
                                    // values are trimmed, so they must be non-null.
                                    myXmlTextWriter.WriteStartElement("enajenaciondeacciones:EnajenaciondeAcciones");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(enajeacciones.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("ContratoIntermediacion");
                                    myXmlTextWriter.WriteString(enajeacciones.ContratoIntermediacion.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("Ganancia");
                                    myXmlTextWriter.WriteString(enajeacciones.Ganancia.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("Perdida");
                                    myXmlTextWriter.WriteString(enajeacciones.Perdida.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                Entities.Retenciones.Complemento.FideicomisonoempresarialEntity fideicomisonoempleado = (Entities.Retenciones.Complemento.FideicomisonoempresarialEntity)complemento;
                                #region Atributos
                                if (tienecomp_fideicomisonoempresarial)
                                {
                                    // The key check only guaranteed DeduccOSalidas on some entry
                                    // of this type. Each of the three child elements below is
                                    // written only when its own object exists.
                                    myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:Fideicomisonoempresarial");
                                   
                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(fideicomisonoempleado.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if(fideicomisonoempleado.IngresosOEntradas!=null)
                                    {
                                        // The three amounts of IngresosOEntradas are written
                                        // without a -1 check.
                                        myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:IngresosOEntradas");

                                        myXmlTextWriter.WriteStartAttribute("MontTotEntradasPeriodo");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.IngresosOEntradas.MontTotEntradasPeriodo.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("PartPropAcumDelFideicom");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.IngresosOEntradas.PartPropAcumDelFideicom.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("PropDelMontTot");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.IngresosOEntradas.PropDelMontTot.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        if(fideicomisonoempleado.IngresosOEntradas.IntegracIngresos!=null)
                                        {
                                            // At most one IntegracIngresos child is written, and
                                            // its Concepto is trimmed, so it must be non-null.
                                            myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:IntegracIngresos");

                                            myXmlTextWriter.WriteStartAttribute("Concepto");
                                            myXmlTextWriter.WriteString(fideicomisonoempleado.IngresosOEntradas.IntegracIngresos.Concepto.Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                            myXmlTextWriter.WriteEndElement();
                                        }
                                        

                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    
                                    if(fideicomisonoempleado.DeduccOSalidas!=null)
                                    {
                                        myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:DeduccOSalidas");

                                        myXmlTextWriter.WriteStartAttribute("MontTotEgresPeriodo");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.DeduccOSalidas.MontTotEgresPeriodo.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("PartPropDelFideicom");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.DeduccOSalidas.PartPropDelFideicom.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("PropDelMontTot");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.DeduccOSalidas.PropDelMontTot.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        if(fideicomisonoempleado.DeduccOSalidas.IntegracEgresos!=null)
                                        {
                                            myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:IntegracEgresos");

                                            // The egress concept is written under the attribute
                                            // name ConceptoS, read from the Concepto property.
                                            myXmlTextWriter.WriteStartAttribute("ConceptoS");
                                            myXmlTextWriter.WriteString(fideicomisonoempleado.DeduccOSalidas.IntegracEgresos.Concepto.Trim());
                                            myXmlTextWriter.WriteEndAttribute();

                                            myXmlTextWriter.WriteEndElement();
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if(fideicomisonoempleado.RetEfectFideicomiso!=null)
                                    {
                                        // Both attributes are required once RetEfectFideicomiso
                                        // exists, and the description is trimmed.
                                        myXmlTextWriter.WriteStartElement("fideicomisonoempresarial:RetEfectFideicomiso");

                                        myXmlTextWriter.WriteStartAttribute("MontRetRelPagFideic");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.RetEfectFideicomiso.MontRetRelPagFideic.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("DescRetRelPagFideic");
                                        myXmlTextWriter.WriteString(fideicomisonoempleado.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.INTERESES:
                                Entities.Retenciones.Complemento.InteresesEntity intereses = (Entities.Retenciones.Complemento.InteresesEntity)complemento;
                                #region Atributos
                                if (tienecomp_intereses)
                                {
                                    // Every intereses attribute is written unconditionally. The
                                    // text values are trimmed and must be non-null, and the
                                    // amounts have no -1 check.
                                    myXmlTextWriter.WriteStartElement("intereses:Intereses");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(intereses.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("SistFinanciero");
                                    myXmlTextWriter.WriteString(intereses.SistFinanciero.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("RetiroAORESRetInt");
                                    myXmlTextWriter.WriteString(intereses.RetiroAORESRetInt.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("OperFinancDerivad");
                                    myXmlTextWriter.WriteString(intereses.OperFinancDerivad.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontIntNominal");
                                    myXmlTextWriter.WriteString(intereses.MontIntNominal.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontIntReal");
                                    myXmlTextWriter.WriteString(intereses.MontIntReal.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("Perdida");
                                    myXmlTextWriter.WriteString(intereses.Perdida.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS:
                                Entities.Retenciones.Complemento.IntereseshipotecariosEntity interesesHipotecarios = (Entities.Retenciones.Complemento.IntereseshipotecariosEntity)complemento;
                                #region Atributos
                                if (tienecomp_intereseshipotecarios)
                                {
                                    // CreditoDeInstFinanc and SaldoInsoluto are required. The four
                                    // amounts below are optional through the -1 sentinel, and
                                    // NumContrato is optional when empty.
                                    myXmlTextWriter.WriteStartElement("intereseshipotecarios:Intereseshipotecarios");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(interesesHipotecarios.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("CreditoDeInstFinanc");
                                    myXmlTextWriter.WriteString(interesesHipotecarios.CreditoDeInstFinanc.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("SaldoInsoluto");
                                    myXmlTextWriter.WriteString(interesesHipotecarios.SaldoInsoluto.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if(interesesHipotecarios.PropDeducDelCredit!=-1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("PropDeducDelCredit");
                                        myXmlTextWriter.WriteString(interesesHipotecarios.PropDeducDelCredit.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }
                                    

                                    if (interesesHipotecarios.MontTotIntNominalesDev != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotIntNominalesDev");
                                        myXmlTextWriter.WriteString(interesesHipotecarios.MontTotIntNominalesDev.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }
                                    

                                    if (interesesHipotecarios.MontTotIntNominalesDevYPag != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotIntNominalesDevYPag");
                                        myXmlTextWriter.WriteString(interesesHipotecarios.MontTotIntNominalesDevYPag.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }
                                    

                                    if (interesesHipotecarios.MontTotIntRealPagDeduc !=-1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotIntRealPagDeduc");
                                        myXmlTextWriter.WriteString(interesesHipotecarios.MontTotIntRealPagDeduc.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }
                                    

                                    if (!string.IsNullOrEmpty(interesesHipotecarios.NumContrato))
                                    {
                                        myXmlTextWriter.WriteStartAttribute("NumContrato");
                                        myXmlTextWriter.WriteString(interesesHipotecarios.NumContrato.Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                Entities.Retenciones.Complemento.OperacionesconderivadosEntity operacionesconderivados = (Entities.Retenciones.Complemento.OperacionesconderivadosEntity)complemento;
                                #region Atributos
                                if (tienecomp_operacionesconderivados)
                                {
                                    // The two amounts are written without a sentinel check.
                                    // MontGanAcum is known not to be -1 only for an entry that
                                    // passed the key check.
                                    myXmlTextWriter.WriteStartElement("operacionesconderivados:Operacionesconderivados");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(operacionesconderivados.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontGanAcum");
                                    myXmlTextWriter.WriteString(operacionesconderivados.MontGanAcum.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontPerdDed");
                                    myXmlTextWriter.WriteString(operacionesconderivados.MontPerdDed.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS:
                                Entities.Retenciones.Complemento.PagosaextranjerosEntity pagosaextranjeros = (Entities.Retenciones.Complemento.PagosaextranjerosEntity)complemento;
                                #region Atributos
                                if (tienecomp_pagosaextranjeros)
                                {
                                    // Version is written as given, without Trim, unlike most
                                    // Version attributes in this method.
                                    myXmlTextWriter.WriteStartElement("pagosaextranjeros:Pagosaextranjeros");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(pagosaextranjeros.Version);
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("EsBenefEfectDelCobro");
                                    myXmlTextWriter.WriteString(pagosaextranjeros.EsBenefEfectDelCobro.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    // NoBeneficiario and Beneficiario are checked independently,
                                    // so an entry can produce either child, both, or neither.
                                    if(pagosaextranjeros.NoBeneficiario!=null)
                                    {
                                        myXmlTextWriter.WriteStartElement("pagosaextranjeros:NoBeneficiario");

                                        myXmlTextWriter.WriteStartAttribute("PaisDeResidParaEfecFisc");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.NoBeneficiario.PaisDeResidParaEfecFisc.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("ConceptoPago");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.NoBeneficiario.ConceptoPago.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("DescripcionConcepto");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.NoBeneficiario.DescripcionConcepto.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if(pagosaextranjeros.Beneficiario!=null)
                                    {
                                        myXmlTextWriter.WriteStartElement("pagosaextranjeros:Beneficiario");

                                        myXmlTextWriter.WriteStartAttribute("RFC");
                                        // All five beneficiary attributes are required once
                                        // Beneficiario exists. Every one except NomDenRazSocB is
                                        // trimmed.
                                        myXmlTextWriter.WriteString(pagosaextranjeros.Beneficiario.RFC.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("CURP");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.Beneficiario.CURP.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("NomDenRazSocB");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.Beneficiario.NomDenRazSocB);
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("ConceptoPago");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.Beneficiario.ConceptoPago.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteStartAttribute("DescripcionConcepto");
                                        myXmlTextWriter.WriteString(pagosaextranjeros.Beneficiario.DescripcionConcepto.Trim());
                                        myXmlTextWriter.WriteEndAttribute();

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO:
                                Entities.Retenciones.Complemento.PlanesderetiroEntity planesderetiro = (Entities.Retenciones.Complemento.PlanesderetiroEntity)complemento;
                                #region Atributos
                                if (tienecomp_planesderetiro)
                                {
                                    // Version is written as given, without Trim.
                                    myXmlTextWriter.WriteStartElement("planesderetiro:Planesderetiro");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(planesderetiro.Version);
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("SistemaFinanc");
                                    myXmlTextWriter.WriteString(planesderetiro.SistemaFinanc.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if (planesderetiro.MontTotAportAnioInmAnterior != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotAportAnioInmAnterior");
                                        myXmlTextWriter.WriteString(planesderetiro.MontTotAportAnioInmAnterior.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    // This amount and the two HuboRetiros flags are written
                                    // unconditionally. The remaining amounts are optional through
                                    // -1.
                                    myXmlTextWriter.WriteStartAttribute("MontIntRealesDevengAniooInmAnt");
                                    myXmlTextWriter.WriteString(planesderetiro.MontIntRealesDevengAniooInmAnt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("HuboRetirosAnioInmAntPer");
                                    myXmlTextWriter.WriteString(planesderetiro.HuboRetirosAnioInmAntPer.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if (planesderetiro.MontTotRetiradoAnioInmAntPer != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotRetiradoAnioInmAntPer");
                                        myXmlTextWriter.WriteString(planesderetiro.MontTotRetiradoAnioInmAntPer.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    if (planesderetiro.MontTotExentRetiradoAnioInmAnt != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotExentRetiradoAnioInmAnt");
                                        myXmlTextWriter.WriteString(planesderetiro.MontTotExentRetiradoAnioInmAnt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    if (planesderetiro.MontTotExedenteAnioInmAnt != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotExedenteAnioInmAnt");
                                        myXmlTextWriter.WriteString(planesderetiro.MontTotExedenteAnioInmAnt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    // HuboRetirosAnioInmAnt is trimmed and must be non-null, like
                                    // HuboRetirosAnioInmAntPer above.
                                    myXmlTextWriter.WriteStartAttribute("HuboRetirosAnioInmAnt");
                                    myXmlTextWriter.WriteString(planesderetiro.HuboRetirosAnioInmAnt.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if (planesderetiro.MontTotRetiradoAnioInmAnt != -1M)
                                    {
                                        myXmlTextWriter.WriteStartAttribute("MontTotRetiradoAnioInmAnt");
                                        myXmlTextWriter.WriteString(planesderetiro.MontTotRetiradoAnioInmAnt.ToString(DecimalesCFD).Replace(",", "").Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.PREMIOS:
                                Entities.Retenciones.Complemento.PremiosEntity premios = (Entities.Retenciones.Complemento.PremiosEntity)complemento;
                                #region Atributos
                                if (tienecomp_premios)
                                {
                                    // All five premios attributes are required. EntidadFederativa
                                    // is the type's key and the three amounts have no -1 check.
                                    myXmlTextWriter.WriteStartElement("premios:Premios");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(premios.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("EntidadFederativa");
                                    myXmlTextWriter.WriteString(premios.EntidadFederativa.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontTotPago");
                                    myXmlTextWriter.WriteString(premios.MontTotPago.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontTotPagoGrav");
                                    myXmlTextWriter.WriteString(premios.MontTotPagoGrav.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("MontTotPagoExent");
                                    myXmlTextWriter.WriteString(premios.MontTotPagoExent.ToString(DecimalesCFD).Replace(",", "").Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;

                            case RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO:
                                Entities.Retenciones.Complemento.SectorFinancieroEntity sectorfinanciero = (Entities.Retenciones.Complemento.SectorFinancieroEntity)complemento;
                                #region Atributos
                                if (tienecomp_sectorfinanciero)
                                {
                                    // IdFideicom and DescripFideicom are required and trimmed.
                                    // NomFideicom is optional.
                                    myXmlTextWriter.WriteStartElement("sectorfinanciero:SectorFinanciero");

                                    myXmlTextWriter.WriteStartAttribute("Version");
                                    myXmlTextWriter.WriteString(sectorfinanciero.Version.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    myXmlTextWriter.WriteStartAttribute("IdFideicom");
                                    myXmlTextWriter.WriteString(sectorfinanciero.IdFideicom.Trim());
                                    myXmlTextWriter.WriteEndAttribute();

                                    if(!string.IsNullOrEmpty(sectorfinanciero.NomFideicom))
                                    {
                                        myXmlTextWriter.WriteStartAttribute("NomFideicom");
                                        myXmlTextWriter.WriteString(sectorfinanciero.NomFideicom.Trim());
                                        myXmlTextWriter.WriteEndAttribute();
                                    }
                                    

                                    myXmlTextWriter.WriteStartAttribute("DescripFideicom");
                                    myXmlTextWriter.WriteString(sectorfinanciero.DescripFideicom.Trim());
                                    myXmlTextWriter.WriteEndAttribute();


                                    myXmlTextWriter.WriteEndElement();
                                }
                                #endregion
                                break;
                        }
                    }
                    #endregion Complemento Arrendamiento

                    //Cerramos el nodo complemento
                    myXmlTextWriter.WriteEndElement();
                }
                #endregion

                //Cerramos el nodo del comprobante
                myXmlTextWriter.WriteEndElement();
                // Closing the writer flushes it and closes the MemoryStream. ToArray still works
                // on a closed MemoryStream, so the bytes can be read afterwards.
                myXmlTextWriter.Close();

                // The returned array holds the full encoded document, prolog included.
                aux = mem.ToArray();
            }
            catch (Exception ex)
            {
                // Every exception from building the document is passed on to the caller, so a
                // missing required value surfaces as an exception and no partial bytes are
                // returned.
                throw ex;
            }
            // aux is assigned only inside the try block, so this point is reached only after a
            // complete document was built.
            return aux;
        }
        #endregion

        #region Guarda archivos en el directorio
        /// <summary>
        /// Método que guarda un archivo en el directorio especificado
        /// </summary>
        /// <param name="FileName">El nombre del archivo</param>
        /// <param name="Data">Un arreglo de bytes que representa al archivo</param>
        public void WriteFile(string FileName, byte[] Data)
        {
            // FileMode.Create creates the file or truncates an existing one. The bytes are written
            // exactly as passed in.
            FileStream fs = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            fs.Write(Data, 0, Data.Length);
            fs.Close();
        }
        #endregion Guarda archivos en el directorio

        /// <summary>
        /// Issues one receipt and returns its pieces in a CfdEntity. The steps must run in this
        /// order: the entity is completed and cleaned before GeneraCadena reads it, the seal is
        /// computed over that chain, and generateXML runs last so the Sello attribute is included.
        /// The Comprobante passed in is modified in place.
        /// </summary>
        public Entities.CfdEntity GeneraFacturaEx(Entities.CertificadoEntity Certificado, Entities.FoliosEntity Folios, Entities.Retenciones.RetencionesEntity Comprobante, string PrivateKeyPath, string XmlFilePath, Entities.ConfiguracionEntity Configuration)
        {
            Cryptography.Components.FirebirdCryptography Encrypter;
            FacturaHandler facturaHandler = new FacturaHandler();
            Entities.CfdEntity results = new Entities.CfdEntity();

            // verificamos la caducidad de los certificados de firma
            Encrypter = new Cryptography.Components.FirebirdCryptography() { PrivateKeySize = Certificado.PrivateKeyLength };
            // The expiry date is read through FirebirdCryptography from the private-key path,
            // using the key length from the certificate entity.
            DateTime dtExpires = Encrypter.GetDateOfExpiry(PrivateKeyPath);
            // The comparison uses FechaExp before the shift below is applied. A receipt dated on
            // or after the expiry moment is refused with an exception.
            if (Comprobante.Retenciones.FechaExp >= dtExpires)
            {
                throw new Exception("Certificado Expiro");
            }

            // Version is forced to "1.0" whatever the caller set, and it becomes the first field
            // of the chain.
            Comprobante.Retenciones.Version = "1.0";
            Comprobante.Retenciones.NumCert = Certificado.SerialNumber;
            Comprobante.Retenciones.Cert = Certificado.Data;
            Comprobante.Retenciones.Serie = Folios.Serie;
            // The folio number is only read here. This method does not advance Folios.NextFolio.
            Comprobante.Retenciones.FolioInt = Folios.NextFolio.ToString();
            //Le restamos 65min a la fecha de Comprobante, para cuando se timbre en solucion fectible no salte error.
            //Soucion fectible toma la fecha en Cd. de mexico para timbrar un comprobante.
            Comprobante.Retenciones.FechaExp = Comprobante.Retenciones.FechaExp.AddMinutes(-65);
            // The header values are copied into the result before cleaning. Version is already
            // "1.0", but Serie is the uncleaned value, while VerificaCaracteresEspeciales later
            // rewrites Comprobante.Retenciones.Serie.
            results.Version = Comprobante.Retenciones.Version;
            results.NoCertificado = Comprobante.Retenciones.NumCert;
            results.Serie = Comprobante.Retenciones.Serie;
            results.Folio = Folios.NextFolio;
            //Verificamos caracteres especiales
            Comprobante = VerificaCaracteresEspeciales(Comprobante);
            // The chain is built after VerificaCaracteresEspeciales has removed pipes from the
            // text fields, so field values cannot add extra separators to the chain.
            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            results.CadenaOriginal = Comprobante.CadenaOriginal;

            //Verificamos si se va sellar el comprobante
            if (Configuration.SellarComprobante)
            { 
                // The seal is EncryptDataSHA1 applied to the exact chain string with the private
                // key. Any later change to a field that feeds the chain would make the seal stop
                // matching.
                Comprobante.Retenciones.Sello = Encrypter.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                results.Sello = Comprobante.Retenciones.Sello;
            }
         
            // The XML is generated from the already sealed entity, so it carries the Sello
            // attribute when sealing is enabled.
            results.Xml = generateXML(Comprobante, Configuration.CantidadDecimalesEnCFD);
            // With an empty XmlFilePath nothing is saved and CFDXML stays unset. Only Xml, the
            // chain and the header values are returned.
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                facturaHandler.GrabarArchivoXml(XmlFilePath, results.Xml);
                results.CFDXML = facturaHandler.GetArchivoXmlEx(results.Xml);
                // IndexOf returns 0 when the text already starts with "<", and -1 when there is
                // none. Only a positive index trims anything.
                var index = results.CFDXML.IndexOf("<");
                if (index > 0) 
                { 
                    // Drops any characters in front of the first "<". For example, "xy<a/>" has
                    // index 2 and becomes "<a/>".
                    results.CFDXML = results.CFDXML.Substring(index, results.CFDXML.Length - index);
                }
            }
            return results;
        }

        #region Genera la cadena original
        /// <summary>
        /// Metodo Principal que genera la cadena .
        /// </summary>
        public string GeneraCadena(Entities.Retenciones.RetencionesEntity retencion, Int16 CantidadDecimales, Entities.ConfiguracionEntity configuracion)
        {
            string strxcadenaoriginal;
            try
            {
                //Variable para cantidad decimales
                string DecimalesCFD = string.Format("N{0}", CantidadDecimales);
                // A new list for every call. The whole chain for this receipt is collected here
                // through AddToList, in the order of the statements below.
                _fields = new List<string>();
                #region Comprobante
                // The chain's field order is fixed by this sequence: Version, NumCert, FolioInt,
                // date, CveRetenc, DescRetenc. It does not depend on the attribute order used in
                // generateXML.
                AddToList(retencion.Retenciones.Version);
                AddToList(retencion.Retenciones.NumCert);
                AddToList(retencion.Retenciones.FolioInt);
                // The suffix is added before AddToList sees the value, so this entry is never
                // empty. An empty FechaFormatted still contributes "-06:00".
                AddToList(retencion.Retenciones.FechaFormatted+ "-06:00");
                AddToList(retencion.Retenciones.CveRetenc);
                AddToList(retencion.Retenciones.DescRetenc);
                #endregion

                #region Emisor
                // Emisor is read without a null check, so it must be set. Empty fields among these
                // three are dropped by AddToList.
                AddToList(retencion.Emisor.RFCEmisor);
                AddToList(retencion.Emisor.NomDenRazSocE);
                AddToList(retencion.Emisor.CURPE);
                #endregion Emisor

                #region Receptor
                // This follows the same rule as generateXML: receptor fields appear only when
                // Nacionalidad is non-empty. Under NACIONAL with a null Nacional, only the
                // nationality enters the chain.
                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    AddToList(retencion.Receptor.Nacionalidad);
                    // The trim-and-upper-case comparison matches generateXML, so both outputs take
                    // the same branch.
                    if (string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Nacional != null)
                    {
                        AddToList(retencion.Receptor.Nacional.RFCRecep);
                        AddToList(retencion.Receptor.Nacional.NomDenRazSocR);
                        AddToList(retencion.Receptor.Nacional.CURPR);
                    }
                    else if (!string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Extranjero != null)
                    {
                        // Under a non-NACIONAL nationality, the foreign identifiers enter the
                        // chain, in the order NumRegIdTrib then NomDenRazSocR.
                        AddToList(retencion.Receptor.Extranjero.NumRegIdTrib);
                        AddToList(retencion.Receptor.Extranjero.NomDenRazSocR);
                    }
                }
                #endregion

                #region Periodo
                if(retencion.Periodo!=null)
                {
                    // The period values enter as default ToString text, the same way generateXML
                    // renders them, minus its Trim.
                    AddToList(retencion.Periodo.MesIni.ToString());
                    AddToList(retencion.Periodo.MesFin.ToString());
                    AddToList(retencion.Periodo.Ejerc.ToString());
                }
                #endregion

                #region Totales
                if(retencion.Totales!=null)
                {
                    // Amounts use the same format as the XML. A -1 becomes "", which AddToList
                    // then drops, so the chain has no field at all for that amount rather than an
                    // empty one.
                    AddToList(retencion.Totales.MontoTotOperacion != -1M ? retencion.Totales.MontoTotOperacion.ToString(DecimalesCFD).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotGrav != -1M ? retencion.Totales.MontoTotGrav.ToString(DecimalesCFD).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotExent != -1M ? retencion.Totales.MontoTotExent.ToString(DecimalesCFD).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontTotRet != -1M ? retencion.Totales.MontTotRet.ToString(DecimalesCFD).Replace(",", "") : "");

                    if(retencion.Totales.ImpuestosRetenidos!=null)
                    {
                        if(retencion.Totales.ImpuestosRetenidos.Count>0)
                        {
                            foreach (Entities.Retenciones.ImpRetenidos impRetenidos in retencion.Totales.ImpuestosRetenidos)
                            {
                                // Tax entries enter in the order BaseRet, Impuesto, MontoRet,
                                // TipoPagoRet, with absent ones skipped. This order is fixed here
                                // and differs from the XML attribute order.
                                AddToList(impRetenidos.BaseRet != -1M ? impRetenidos.BaseRet.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(impRetenidos.Impuesto);
                                AddToList(impRetenidos.MontoRet != -1M ? impRetenidos.MontoRet.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(impRetenidos.TipoPagoRet);
                            }
                        }
                    }
                    
                }
                #endregion

                #region Complemento
                //Complementos de la retencion
                if(retencion.Complementos!=null && retencion.Complementos.Count>0)
                {
                    // Entries contribute in list order, which is the same order that the second
                    // pass of generateXML uses to write them.
                    foreach(Entities.Retenciones.Complemento.IComplementoEntity complemento in retencion.Complementos)
                    {
                        // Same rule as generateXML: a type is written only when some entry of it has its key field.
                        bool tieneClave = false;
                        // For each entry the whole list is scanned again, so the work grows with
                        // the square of the list length. Example: Premios A without
                        // EntidadFederativa followed by Premios B with it makes both A and B
                        // count, just as the type flag does in generateXML.
                        foreach (Entities.Retenciones.Complemento.IComplementoEntity otro in retencion.Complementos)
                            if (otro.Tipo == complemento.Tipo && ComplementoTieneClave(otro))
                                tieneClave = true;
                        if (!tieneClave)
                            continue;
                        // A type with no case here contributes nothing. ComplementoTieneClave also
                        // returns false for such a type, so the continue above already skips it.
                        switch(complemento.Tipo)
                        {
                            case RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES:
                                Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity enajenacioncomplemento = (Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity)complemento;
                                AddToList(enajenacioncomplemento.Version);
                                AddToList(enajenacioncomplemento.ContratoIntermediacion);
                                // Ganancia and Perdida follow the sentinel rule, so -1 drops the
                                // field, while generateXML writes them without that check.
                                AddToList(enajenacioncomplemento.Ganancia!=-1M ? enajenacioncomplemento.Ganancia.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(enajenacioncomplemento.Perdida!=-1M ? enajenacioncomplemento.Perdida.ToString(DecimalesCFD).Replace(",", "") : "");
                                break;

                            case RetencionesEntity.TipoComplementos.DIVIDENDOS:
                                Entities.Retenciones.Complemento.DividendosEntity dividendocomplemento = (Entities.Retenciones.Complemento.DividendosEntity)complemento;
                                AddToList(dividendocomplemento.Version);
                                // Version is added first. The DividOUtil fields are added only
                                // under the same condition that writes the DividOUtil element in
                                // the XML.
                                if (dividendocomplemento.DividOUtil!=null && !string.IsNullOrEmpty(dividendocomplemento.DividOUtil.CveTipDivOUtil))
                                {
                                    AddToList(dividendocomplemento.DividOUtil.CveTipDivOUtil);
                                    AddToList(dividendocomplemento.DividOUtil.MontISRAcredRetMexico != -1M ? dividendocomplemento.DividOUtil.MontISRAcredRetMexico.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(dividendocomplemento.DividOUtil.MontISRAcredRetExtranjero != -1M ? dividendocomplemento.DividOUtil.MontISRAcredRetExtranjero.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(dividendocomplemento.DividOUtil.MontRetExtDivExt != -1M ? dividendocomplemento.DividOUtil.MontRetExtDivExt.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(dividendocomplemento.DividOUtil.TipoSocDistrDiv);
                                    AddToList(dividendocomplemento.DividOUtil.MontISRAcredNal != -1M ? dividendocomplemento.DividOUtil.MontISRAcredNal.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(dividendocomplemento.DividOUtil.MontDivAcumNal != -1M ? dividendocomplemento.DividOUtil.MontDivAcumNal.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(dividendocomplemento.DividOUtil.MontDivAcumExt != -1M ? dividendocomplemento.DividOUtil.MontDivAcumExt.ToString(DecimalesCFD).Replace(",", "") : "");
                                }

                                // Only Remanente being present is checked here. A ProporcionRem of
                                // -1 turns into "", which AddToList drops, so the result matches
                                // the XML, which omits the element in that case.
                                if(dividendocomplemento.Remanente != null)
                                {
                                    AddToList(dividendocomplemento.Remanente.ProporcionRem != -1M?dividendocomplemento.Remanente.ProporcionRem.ToString(DecimalesCFD).Replace(",", ""):"");
                                }
                                break;

                            case RetencionesEntity.TipoComplementos.INTERESES:
                                Entities.Retenciones.Complemento.InteresesEntity interesescomplemento = (Entities.Retenciones.Complemento.InteresesEntity)complemento;
                                AddToList(interesescomplemento.Version);
                                AddToList(interesescomplemento.SistFinanciero);
                                AddToList(interesescomplemento.RetiroAORESRetInt);
                                AddToList(interesescomplemento.OperFinancDerivad);
                                AddToList(interesescomplemento.MontIntNominal != -1M ? interesescomplemento.MontIntNominal.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(interesescomplemento.MontIntReal != -1M ? interesescomplemento.MontIntReal.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(interesescomplemento.Perdida != -1M ? interesescomplemento.Perdida.ToString(DecimalesCFD).Replace(",", "") : "");
                                break;
                            case RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity arrendamientocomplemento = (Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity)complemento;
                                AddToList(arrendamientocomplemento.Version);
                                // Arrendamiento fields enter in a fixed order, and each -1 amount
                                // drops out of the chain.
                                AddToList(arrendamientocomplemento.PagProvEfecPorFiduc != -1M ? arrendamientocomplemento.PagProvEfecPorFiduc.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.RendimFideicom != -1M ? arrendamientocomplemento.RendimFideicom.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.DeduccCorresp != -1M ? arrendamientocomplemento.DeduccCorresp.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.MontTotRet != -1M ? arrendamientocomplemento.MontTotRet.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.MontResFiscDistFibras != -1M ? arrendamientocomplemento.MontResFiscDistFibras.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.MontOtrosConceptDistr != -1M ? arrendamientocomplemento.MontOtrosConceptDistr.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(arrendamientocomplemento.DescrMontOtrosConceptDistr);
                                break;

                            case RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS:
                                Entities.Retenciones.Complemento.PagosaextranjerosEntity pagosextranjeros = (Entities.Retenciones.Complemento.PagosaextranjerosEntity)complemento;
                                AddToList(pagosextranjeros.Version);
                                // Both recipient groups are checked independently, as in
                                // generateXML, so their fields appear in the order NoBeneficiario
                                // then Beneficiario.
                                AddToList(pagosextranjeros.EsBenefEfectDelCobro);
                                if(pagosextranjeros.NoBeneficiario!=null)
                                {
                                    AddToList(pagosextranjeros.NoBeneficiario.PaisDeResidParaEfecFisc);
                                    AddToList(pagosextranjeros.NoBeneficiario.ConceptoPago);
                                    AddToList(pagosextranjeros.NoBeneficiario.DescripcionConcepto);
                                }
                                if(pagosextranjeros.Beneficiario!=null)
                                {
                                    AddToList(pagosextranjeros.Beneficiario.RFC);
                                    AddToList(pagosextranjeros.Beneficiario.CURP);
                                    AddToList(pagosextranjeros.Beneficiario.NomDenRazSocB);
                                    AddToList(pagosextranjeros.Beneficiario.ConceptoPago);
                                    AddToList(pagosextranjeros.Beneficiario.DescripcionConcepto);
                                }
                                break;

                            case RetencionesEntity.TipoComplementos.PREMIOS:
                                Entities.Retenciones.Complemento.PremiosEntity premiocomplemento = (Entities.Retenciones.Complemento.PremiosEntity)complemento;
                                AddToList(premiocomplemento.Version);
                                AddToList(premiocomplemento.EntidadFederativa);
                                AddToList(premiocomplemento.MontTotPago != -1M ? premiocomplemento.MontTotPago.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(premiocomplemento.MontTotPagoGrav != -1M ? premiocomplemento.MontTotPagoGrav.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(premiocomplemento.MontTotPagoExent != -1M ? premiocomplemento.MontTotPagoExent.ToString(DecimalesCFD).Replace(",", "") : "");
                                break;

                            case RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                Entities.Retenciones.Complemento.FideicomisonoempresarialEntity fideicomisononempresarialcomplemento= (Entities.Retenciones.Complemento.FideicomisonoempresarialEntity)complemento;
                                AddToList(fideicomisononempresarialcomplemento.Version);
                                // Each child group adds its fields only when present. Its amounts
                                // go through the sentinel rule.
                                if(fideicomisononempresarialcomplemento.IngresosOEntradas!=null)
                                {
                                    AddToList(fideicomisononempresarialcomplemento.IngresosOEntradas.MontTotEntradasPeriodo != -1M ? fideicomisononempresarialcomplemento.IngresosOEntradas.MontTotEntradasPeriodo.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(fideicomisononempresarialcomplemento.IngresosOEntradas.PartPropAcumDelFideicom != -1M ? fideicomisononempresarialcomplemento.IngresosOEntradas.PartPropAcumDelFideicom.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(fideicomisononempresarialcomplemento.IngresosOEntradas.PropDelMontTot != -1M ? fideicomisononempresarialcomplemento.IngresosOEntradas.PropDelMontTot.ToString(DecimalesCFD).Replace(",", "") : "");

                                    if(fideicomisononempresarialcomplemento.IngresosOEntradas.IntegracIngresos != null)
                                    {
                                        AddToList(fideicomisononempresarialcomplemento.IngresosOEntradas.IntegracIngresos.Concepto);
                                    }
                                }

                                if(fideicomisononempresarialcomplemento.DeduccOSalidas!=null)
                                {
                                    AddToList(fideicomisononempresarialcomplemento.DeduccOSalidas.MontTotEgresPeriodo != -1M ? fideicomisononempresarialcomplemento.DeduccOSalidas.MontTotEgresPeriodo.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(fideicomisononempresarialcomplemento.DeduccOSalidas.PartPropDelFideicom != -1M ? fideicomisononempresarialcomplemento.DeduccOSalidas.PartPropDelFideicom.ToString(DecimalesCFD).Replace(",", "") : "");
                                    AddToList(fideicomisononempresarialcomplemento.DeduccOSalidas.PropDelMontTot != -1M ? fideicomisononempresarialcomplemento.DeduccOSalidas.PropDelMontTot.ToString(DecimalesCFD).Replace(",", "") : "");

                                    if (fideicomisononempresarialcomplemento.DeduccOSalidas.IntegracEgresos!=null)
                                    {
                                        // This value is added directly instead of through
                                        // AddToList. It is not trimmed, and a null or empty value
                                        // still takes a position, which string.Join renders as an
                                        // empty field between two pipes.
                                        _fields.Add(fideicomisononempresarialcomplemento.DeduccOSalidas.IntegracEgresos.Concepto);
                                    }
                                }

                                if(fideicomisononempresarialcomplemento.RetEfectFideicomiso!=null)
                                {
                                    // The description is converted to decimal before it is
                                    // compared with the -1 sentinel. The formatted text is then
                                    // taken from the original value.
                                    AddToList(Convert.ToDecimal(fideicomisononempresarialcomplemento.RetEfectFideicomiso.MontRetRelPagFideic) != -1M ? fideicomisononempresarialcomplemento.RetEfectFideicomiso.MontRetRelPagFideic.ToString(DecimalesCFD).Replace(",", "") : "");
                                    // Like the IntegracEgresos concept above, this bypasses
                                    // AddToList: empty values stay in the chain.
                                    _fields.Add(fideicomisononempresarialcomplemento.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                }

                                break;
                            case RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO:
                                Entities.Retenciones.Complemento.PlanesderetiroEntity planesderetiro = (Entities.Retenciones.Complemento.PlanesderetiroEntity)complemento;
                                // Text flags and amounts are interleaved in this order. Absent
                                // amounts and empty flags are skipped.
                                AddToList(planesderetiro.Version);
                                AddToList(planesderetiro.SistemaFinanc);
                                AddToList(planesderetiro.MontTotAportAnioInmAnterior != -1M ? planesderetiro.MontTotAportAnioInmAnterior.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(planesderetiro.MontIntRealesDevengAniooInmAnt != -1M ? planesderetiro.MontIntRealesDevengAniooInmAnt.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(planesderetiro.HuboRetirosAnioInmAntPer);
                                AddToList(planesderetiro.MontTotRetiradoAnioInmAntPer != -1M ? planesderetiro.MontTotRetiradoAnioInmAntPer.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(planesderetiro.MontTotExentRetiradoAnioInmAnt != -1M ? planesderetiro.MontTotExentRetiradoAnioInmAnt.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(planesderetiro.MontTotExedenteAnioInmAnt != -1M ? planesderetiro.MontTotExedenteAnioInmAnt.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(planesderetiro.HuboRetirosAnioInmAnt);
                                AddToList(planesderetiro.MontTotRetiradoAnioInmAnt != -1M ? planesderetiro.MontTotRetiradoAnioInmAnt.ToString(DecimalesCFD).Replace(",", "") : "");
                                break;
                            case RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS:
                                Entities.Retenciones.Complemento.IntereseshipotecariosEntity intereseshipotecarios = (Entities.Retenciones.Complemento.IntereseshipotecariosEntity)complemento;
                                // Mortgage-interest fields enter in a fixed order, with -1 amounts
                                // and an empty NumContrato left out.
                                AddToList(intereseshipotecarios.Version);
                                AddToList(intereseshipotecarios.CreditoDeInstFinanc);
                                AddToList(intereseshipotecarios.SaldoInsoluto != -1M ? intereseshipotecarios.SaldoInsoluto.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(intereseshipotecarios.PropDeducDelCredit != -1M ? intereseshipotecarios.PropDeducDelCredit.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(intereseshipotecarios.MontTotIntNominalesDev != -1M ? intereseshipotecarios.MontTotIntNominalesDev.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(intereseshipotecarios.MontTotIntNominalesDevYPag != -1M ? intereseshipotecarios.MontTotIntNominalesDevYPag.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(intereseshipotecarios.MontTotIntRealPagDeduc != -1M ? intereseshipotecarios.MontTotIntRealPagDeduc.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(intereseshipotecarios.NumContrato);
                                break;

                            case RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                Entities.Retenciones.Complemento.OperacionesconderivadosEntity operacionesconderivados = (Entities.Retenciones.Complemento.OperacionesconderivadosEntity)complemento;
                                AddToList(operacionesconderivados.Version);
                                AddToList(operacionesconderivados.MontGanAcum != -1M ? operacionesconderivados.MontGanAcum.ToString(DecimalesCFD).Replace(",", "") : "");
                                AddToList(operacionesconderivados.MontPerdDed != -1M ? operacionesconderivados.MontPerdDed.ToString(DecimalesCFD).Replace(",", "") : "");
                                break;

                            case RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO:
                                Entities.Retenciones.Complemento.SectorFinancieroEntity sectorfinanciero = (Entities.Retenciones.Complemento.SectorFinancieroEntity)complemento;
                                // Empty values are skipped by AddToList. NomFideicom is optional
                                // in the XML as well.
                                AddToList(sectorfinanciero.Version);
                                AddToList(sectorfinanciero.IdFideicom);
                                AddToList(sectorfinanciero.NomFideicom);
                                AddToList(sectorfinanciero.DescripFideicom);
                                break;
                        }
                    }
                }
                #endregion

                // Fields are joined with single pipes and wrapped in double pipes. The list
                // ["1.0","123","45"] gives "||1.0|123|45||", and an empty list gives "||||".
                strxcadenaoriginal = "||" + string.Join("|", _fields.ToArray()) + "||";
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return strxcadenaoriginal;
        }
        #endregion
        /// <summary>
        /// Null and empty values are skipped entirely. A whitespace-only value passes the check and
        /// is trimmed to "", so it still takes a position, shown as two adjacent pipes.
        /// </summary>
        private void AddToList(string field)
        {
            if (!String.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());
            }
        }

        /// <summary>
        /// Same key-field check that generateXML uses to declare each supplement type.
        /// </summary>
        private bool ComplementoTieneClave(Entities.Retenciones.Complemento.IComplementoEntity comp)
        {
            // Repeats, for a single entry, the key checks that generateXML's first pass uses to
            // declare a type. Keeping the two sets of checks identical is what keeps the chain and
            // the XML in agreement. Any Tipo without a case returns false.
            switch (comp.Tipo)
            {
                case RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                    return ((Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity)comp).PagProvEfecPorFiduc != -1M;
                case RetencionesEntity.TipoComplementos.DIVIDENDOS:
                    Entities.Retenciones.Complemento.DividendosEntity div = (Entities.Retenciones.Complemento.DividendosEntity)comp;
                    return (div.DividOUtil != null && !string.IsNullOrEmpty(div.DividOUtil.CveTipDivOUtil))
                        || (div.Remanente != null && div.Remanente.ProporcionRem != -1M);
                case RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity)comp).ContratoIntermediacion);
                case RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                    return ((Entities.Retenciones.Complemento.FideicomisonoempresarialEntity)comp).DeduccOSalidas != null;
                case RetencionesEntity.TipoComplementos.INTERESES:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.InteresesEntity)comp).SistFinanciero);
                case RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.IntereseshipotecariosEntity)comp).CreditoDeInstFinanc);
                case RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS:
                    return ((Entities.Retenciones.Complemento.OperacionesconderivadosEntity)comp).MontGanAcum != -1M;
                case RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.PagosaextranjerosEntity)comp).EsBenefEfectDelCobro);
                case RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.PlanesderetiroEntity)comp).SistemaFinanc);
                case RetencionesEntity.TipoComplementos.PREMIOS:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.PremiosEntity)comp).EntidadFederativa);
                case RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO:
                    return !string.IsNullOrEmpty(((Entities.Retenciones.Complemento.SectorFinancieroEntity)comp).IdFideicom);
                default:
                    return false;
            }
        }

        #region Format Date
        /// <summary>
        /// Da formato a la fecha del comprobante en formato ISO 8601
        /// </summary>
        /// <param name="dDate">DateTime con la fecha del comprobante a dar formato ISO 8601</param>
        /// <returns>El string con la fecha con formato ISO 8601 y que sea valida para el SAT</returns>
        public string FormatDateISO8601(DateTime dDate)
        {
            // The "s" pattern yields the invariant sortable form yyyy-MM-ddTHH:mm:ss with no
            // offset. The replacements then turn any space into T and any slash into a dash.
            return dDate.ToString("s").Replace(' ','T').Replace('/', '-');
        }
        #endregion

        #region Timbrado Integracion Comercio Digital Cancelacion de CFDI Retencion

        /// <summary>
        /// Valida y cancela un comprobante mediante su UUID
        /// </summary>
        /// <param name="username">Usuario</param>
        /// <param name="password">Password</param>
        /// <param name="RFC">RFC</param>
        /// <param name="UUID">UUID</param>
        /// <param name="PassPrivada">PassPrivada</param>
        /// <param name="Key">Key</param>
        /// <param name="Cer">Cer</param>
        /// <param name="produccion">True para timbrar en produccion y false para hacer pruebas</param>
        public string ComercioDigitalCancelaCFDIRetencion(string username, string password, string RFC, string UUID, string PassPrivada, byte[] Key, byte[] Cer, bool produccion)
        {
            // The method either returns the service's reply when it starts with OK, or throws with
            // the reply text. It never returns any other value.
            string success = "";
            byte[] u;

            if (produccion)
            {
                CFDIComercioDigitalCancelaRetenProduccion.Soap produccionObj = new CFDIComercioDigitalCancelaRetenProduccion.Soap();
                // The last flag sent is the inverse of produccion, so the production client
                // receives false and the test client receives true.
                success = produccionObj.cancela_uuid(username, password, RFC, UUID, PassPrivada, Key, Cer, !produccion, out u);
            }
            else
            {
                CFDIComercioDigitalCancelaRetenPruebas.Soap pruebasObj = new CFDIComercioDigitalCancelaRetenPruebas.Soap();
                success = pruebasObj.cancela_uuid(username, password, RFC, UUID, PassPrivada, Key, Cer, !produccion, out u);
            }

            // The check is case-insensitive on the first two characters. "ok: done" passes, and a
            // one-character reply makes Substring throw ArgumentOutOfRangeException.
            if (success != string.Empty && string.Compare(success.Substring(0, 2), "OK", true) == 0)
            {
                return success;
            }
            else
            {
                // The exception message carries the service's reply, so callers can tell why the
                // cancellation did not succeed.
                throw new Exception(string.Format("ComercioDigital.Resultado: {0}", success));
            }
        }

        

        #endregion

        #region Timbrado Web Service SolucionFactible Cancelacion de CFDI Retencion

        /// <summary>
        /// Cancela un comprobante de retenciones usando el web service de solucion factible.
        /// </summary>
        public string SolucionFactibleCancelarCFDIRetencion(string usr, string pass, string PassPrivada, string RFC, string UUID, byte[] Key, byte[] Cer, bool produccion)
        {
            // Unlike the ComercioDigital method, this one reports failure through its return
            // value: it returns "OK" on status 200 and otherwise returns the service's message,
            // and it does not throw for a rejected cancellation.
            if (produccion)
            {
                CFDISolucionFactible.Timbrado prod = new CFDISolucionFactible.Timbrado();

                CFDISolucionFactible.CFDICancelacion StatusResult;
                // Only one UUID is sent, wrapped in a one-element array, so only the first result
                // is inspected.
                StatusResult = prod.cancelar(usr, pass, new string[] { UUID }, Cer, Key, PassPrivada);

                // With no per-UUID result, the top-level message of the response is returned
                // instead.
                if (StatusResult.resultados != null && StatusResult.resultados[0] != null)
                {
                    CFDISolucionFactible.CFDIResultadoCancelacion[] res = StatusResult.resultados;

                    if (res[0].status == 200)
                    {
                        return "OK";
                    }
                    else
                    {
                        return res[0].mensaje;
                    }
                }
                else
                {
                    return StatusResult.mensaje;
                }

            }
            else
            {
                CFDISolucionFactibleTest.Timbrado prodtest = new CFDISolucionFactibleTest.Timbrado();

                CFDISolucionFactibleTest.CFDICancelacion StatusResult;
                // The test branch ignores usr and pass and sends fixed test credentials. The UUID,
                // certificate, key and key password are still taken from the arguments.
                StatusResult = prodtest.cancelar("testing@solucionfactible.com", "TEST_PASSWORD", new string[] { UUID }, Cer, Key, PassPrivada);

                if (StatusResult.resultados != null && StatusResult.resultados[0] != null)
                {
                    CFDISolucionFactibleTest.CFDIResultadoCancelacion[] res = StatusResult.resultados;

                    if (res[0].status == 200)
                    {
                        return "OK";
                    }
                    else
                    {
                        return res[0].mensaje;
                    }
                }
                else
                {
                    return StatusResult.mensaje;
                }
            }
        }

        #endregion

        #region Timbrado FacturaHoy Cancelacion de CFDI Retencion

        public string FactureHoyCancelaCFIRetencion()
        {
            string success = "";
            return success;

        }

        #endregion

        #region Timbrado InvoiceOne Cancelacion de CFDI Retencion

        /// <summary>
        /// Cancelar com invoiceone
        /// </summary>
        public string InvoiceOneCancelaCFDIRetencion(string user, string pass, string rfcEmisor, string[] UUIDs, byte[] pfxFile, string passpfx)
        {
            string success = "";
            try
            {
                // A UUID that Guid.TryParse cannot read is left as Guid.Empty and is still sent in
                // its array position.
                Guid[] guids = new Guid[UUIDs.Length];
                for (int i = 0; i < UUIDs.Length; i++)
                    Guid.TryParse(UUIDs[i], out guids[i]);

                TimbreCFDI TFD = new TimbreCFDI();
                // The PFX bytes are passed through CFD3.EncodeTo64 before sending, together with
                // their password.
                IOAcuseCancelacion result = TFD.cancelaCFDIPruebas(user, pass, rfcEmisor, guids, CFD3.EncodeTo64(pfxFile), passpfx);

                // The status name of every UUID that was not cancelled is concatenated with no
                // separator, so two failures produce one joined word in the message.
                for (int j = 0; j < result.ComprobantesCancelado.Length; j++)
                    if (result.ComprobantesCancelado[j].Cancelado != EnumCancelado.Cancelado)
                        success += result.ComprobantesCancelado[j].Cancelado.ToString();

                // Any failure is turned into an exception. The catch below then rethrows it, so
                // the method either returns "OK" or throws.
                if (!string.IsNullOrEmpty(success))
                    throw new Exception(success);

                success = "OK";

            }
            catch (Exception ex)
            {
                // The message is stored in success just before the rethrow, and the method ends
                // through the exception.
                success = ex.Message;
                throw ex;
            }
            return success;
        }

        #endregion

        #region Eliminar Caracteres Especiales
        /// <summary>
        /// Cleans text fields in place through EliminaCaracteresEspeciales and returns the same
        /// object. Only the fields listed here are cleaned, and numeric amounts are left untouched.
        /// A null Comprobante is returned as null.
        /// </summary>
        public Entities.Retenciones.RetencionesEntity VerificaCaracteresEspeciales(Entities.Retenciones.RetencionesEntity Comprobante)
        {
            if(Comprobante!=null)
            {
                if(Comprobante.Emisor!=null)
                {
                    Comprobante.Emisor.CURPE = EliminaCaracteresEspeciales(Comprobante.Emisor.CURPE);
                    Comprobante.Emisor.NomDenRazSocE = EliminaCaracteresEspeciales(Comprobante.Emisor.NomDenRazSocE);
                    Comprobante.Emisor.RFCEmisor = EliminaCaracteresEspeciales(Comprobante.Emisor.RFCEmisor);
                }

                if(Comprobante.Receptor!=null)
                {
                    // eMail is cleaned even though neither GeneraCadena nor generateXML reads it.
                    Comprobante.Receptor.eMail = EliminaCaracteresEspeciales(Comprobante.Receptor.eMail);
                    Comprobante.Receptor.Nacionalidad = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacionalidad);
                    if(Comprobante.Receptor.Extranjero!=null)
                    {
                        Comprobante.Receptor.Extranjero.NomDenRazSocR = EliminaCaracteresEspeciales(Comprobante.Receptor.Extranjero.NomDenRazSocR);
                        Comprobante.Receptor.Extranjero.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.Extranjero.NumRegIdTrib);
                    }

                    if(Comprobante.Receptor.Nacional!=null)
                    {
                        Comprobante.Receptor.Nacional.CURPR = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.CURPR);
                        Comprobante.Receptor.Nacional.NomDenRazSocR = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.NomDenRazSocR);
                        Comprobante.Receptor.Nacional.RFCRecep = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.RFCRecep);
                    }
                }

                if(Comprobante.Retenciones!=null)
                {
                    // CveDescripción and Serie are cleaned along with the fields that do reach the
                    // chain.
                    Comprobante.Retenciones.CveDescripción = EliminaCaracteresEspeciales(Comprobante.Retenciones.CveDescripción);
                    Comprobante.Retenciones.CveRetenc = EliminaCaracteresEspeciales(Comprobante.Retenciones.CveRetenc);
                    Comprobante.Retenciones.DescRetenc = EliminaCaracteresEspeciales(Comprobante.Retenciones.DescRetenc);
                    Comprobante.Retenciones.Serie = EliminaCaracteresEspeciales(Comprobante.Retenciones.Serie);
                    Comprobante.Retenciones.Version = EliminaCaracteresEspeciales(Comprobante.Retenciones.Version);
                }

                if(Comprobante.Totales!=null)
                {
                    if(Comprobante.Totales.ImpuestosRetenidos!=null && Comprobante.Totales.ImpuestosRetenidos.Count>0)
                    {
                        foreach(Entities.Retenciones.ImpRetenidos impretenidos in Comprobante.Totales.ImpuestosRetenidos)
                        {
                            // Each withheld-tax entry has its two text fields cleaned. Amounts are
                            // left as they are.
                            impretenidos.Impuesto = EliminaCaracteresEspeciales(impretenidos.Impuesto);
                            impretenidos.TipoPagoRet = EliminaCaracteresEspeciales(impretenidos.TipoPagoRet);
                        }
                    }
                }

                if(Comprobante.Complementos!=null && Comprobante.Complementos.Count>0)
                {
                    foreach(Entities.Retenciones.Complemento.IComplementoEntity complemento in Comprobante.Complementos)
                    {
                        // Each case casts to the concrete class for the entry's Tipo, like the
                        // other two loops, so a mismatched entry throws InvalidCastException.
                        switch(complemento.Tipo)
                        {
                            case RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES:
                                Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity enajenacioncomplemento = (Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity)complemento;
                                enajenacioncomplemento.ContratoIntermediacion = EliminaCaracteresEspeciales(enajenacioncomplemento.ContratoIntermediacion);
                                enajenacioncomplemento.Version = EliminaCaracteresEspeciales(enajenacioncomplemento.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.DIVIDENDOS:
                                Entities.Retenciones.Complemento.DividendosEntity dividendocomplemento = (Entities.Retenciones.Complemento.DividendosEntity)complemento;
                                
                                dividendocomplemento.Version = EliminaCaracteresEspeciales(dividendocomplemento.Version);
                                
                                if(dividendocomplemento.DividOUtil!=null)
                                {
                                    // Only the two text fields of DividOUtil are cleaned.
                                    // Remanente holds only an amount and is skipped.
                                    dividendocomplemento.DividOUtil.CveTipDivOUtil = EliminaCaracteresEspeciales(dividendocomplemento.DividOUtil.CveTipDivOUtil);
                                    dividendocomplemento.DividOUtil.TipoSocDistrDiv = EliminaCaracteresEspeciales(dividendocomplemento.DividOUtil.TipoSocDistrDiv);
                                }
                                break;

                            case RetencionesEntity.TipoComplementos.INTERESES:
                                Entities.Retenciones.Complemento.InteresesEntity interesescomplemento = (Entities.Retenciones.Complemento.InteresesEntity)complemento;
                                interesescomplemento.OperFinancDerivad = EliminaCaracteresEspeciales(interesescomplemento.OperFinancDerivad);
                                interesescomplemento.RetiroAORESRetInt = EliminaCaracteresEspeciales(interesescomplemento.RetiroAORESRetInt);
                                interesescomplemento.SistFinanciero = EliminaCaracteresEspeciales(interesescomplemento.SistFinanciero);
                                interesescomplemento.Version = EliminaCaracteresEspeciales(interesescomplemento.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity arrendamientocomplemento = (Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity)complemento;
                                arrendamientocomplemento.DescrMontOtrosConceptDistr = EliminaCaracteresEspeciales(arrendamientocomplemento.DescrMontOtrosConceptDistr);
                                arrendamientocomplemento.Version = EliminaCaracteresEspeciales(arrendamientocomplemento.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS:
                                Entities.Retenciones.Complemento.PagosaextranjerosEntity pagosextranjeros = (Entities.Retenciones.Complemento.PagosaextranjerosEntity)complemento;
                                pagosextranjeros.EsBenefEfectDelCobro = EliminaCaracteresEspeciales(pagosextranjeros.EsBenefEfectDelCobro);
                                pagosextranjeros.Version = EliminaCaracteresEspeciales(pagosextranjeros.Version);
                                if(pagosextranjeros.NoBeneficiario!=null)
                                {
                                    pagosextranjeros.NoBeneficiario.ConceptoPago = EliminaCaracteresEspeciales(pagosextranjeros.NoBeneficiario.ConceptoPago);
                                    pagosextranjeros.NoBeneficiario.DescripcionConcepto = EliminaCaracteresEspeciales(pagosextranjeros.NoBeneficiario.DescripcionConcepto);
                                    pagosextranjeros.NoBeneficiario.PaisDeResidParaEfecFisc = EliminaCaracteresEspeciales(pagosextranjeros.NoBeneficiario.PaisDeResidParaEfecFisc);
                                }
                                if(pagosextranjeros.Beneficiario!=null)
                                {
                                    pagosextranjeros.Beneficiario.ConceptoPago = EliminaCaracteresEspeciales(pagosextranjeros.Beneficiario.ConceptoPago);
                                    pagosextranjeros.Beneficiario.CURP = EliminaCaracteresEspeciales(pagosextranjeros.Beneficiario.CURP);
                                    pagosextranjeros.Beneficiario.DescripcionConcepto = EliminaCaracteresEspeciales(pagosextranjeros.Beneficiario.DescripcionConcepto);
                                    pagosextranjeros.Beneficiario.NomDenRazSocB = EliminaCaracteresEspeciales(pagosextranjeros.Beneficiario.NomDenRazSocB);
                                    pagosextranjeros.Beneficiario.RFC = EliminaCaracteresEspeciales(pagosextranjeros.Beneficiario.RFC);
                                }
                                break;

                            case RetencionesEntity.TipoComplementos.PREMIOS:
                                Entities.Retenciones.Complemento.PremiosEntity premiocomplemento = (Entities.Retenciones.Complemento.PremiosEntity)complemento;
                                premiocomplemento.EntidadFederativa = EliminaCaracteresEspeciales(premiocomplemento.EntidadFederativa);
                                premiocomplemento.Version = EliminaCaracteresEspeciales(premiocomplemento.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                Entities.Retenciones.Complemento.FideicomisonoempresarialEntity fideicomisononempresarialcomplemento = (Entities.Retenciones.Complemento.FideicomisonoempresarialEntity)complemento;
                                fideicomisononempresarialcomplemento.Version = EliminaCaracteresEspeciales(fideicomisononempresarialcomplemento.Version);

                                if (fideicomisononempresarialcomplemento.IngresosOEntradas != null)
                                {
                                    // Only the Concepto text of each integration child is cleaned.
                                    // DescRetRelPagFideic in RetEfectFideicomiso is not cleaned
                                    // here.
                                    if(fideicomisononempresarialcomplemento.IngresosOEntradas.IntegracIngresos!=null)
                                        fideicomisononempresarialcomplemento.IngresosOEntradas.IntegracIngresos.Concepto = EliminaCaracteresEspeciales(fideicomisononempresarialcomplemento.IngresosOEntradas.IntegracIngresos.Concepto);
                                }

                                if (fideicomisononempresarialcomplemento.DeduccOSalidas != null)
                                {
                                    if (fideicomisononempresarialcomplemento.DeduccOSalidas.IntegracEgresos != null)
                                        fideicomisononempresarialcomplemento.DeduccOSalidas.IntegracEgresos.Concepto = EliminaCaracteresEspeciales(fideicomisononempresarialcomplemento.DeduccOSalidas.IntegracEgresos.Concepto);
                                }
                                break;

                            case RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO:
                                Entities.Retenciones.Complemento.PlanesderetiroEntity planesderetiro = (Entities.Retenciones.Complemento.PlanesderetiroEntity)complemento;
                                planesderetiro.HuboRetirosAnioInmAnt = EliminaCaracteresEspeciales(planesderetiro.HuboRetirosAnioInmAnt);
                                planesderetiro.HuboRetirosAnioInmAntPer = EliminaCaracteresEspeciales(planesderetiro.HuboRetirosAnioInmAntPer);
                                planesderetiro.SistemaFinanc = EliminaCaracteresEspeciales(planesderetiro.SistemaFinanc);
                                planesderetiro.Version = EliminaCaracteresEspeciales(planesderetiro.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS:
                                Entities.Retenciones.Complemento.IntereseshipotecariosEntity intereseshipotecarios = (Entities.Retenciones.Complemento.IntereseshipotecariosEntity)complemento;
                                intereseshipotecarios.CreditoDeInstFinanc = EliminaCaracteresEspeciales(intereseshipotecarios.CreditoDeInstFinanc);
                                intereseshipotecarios.NumContrato = EliminaCaracteresEspeciales(intereseshipotecarios.NumContrato);
                                intereseshipotecarios.Version = EliminaCaracteresEspeciales(intereseshipotecarios.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                Entities.Retenciones.Complemento.OperacionesconderivadosEntity operacionesconderivados = (Entities.Retenciones.Complemento.OperacionesconderivadosEntity)complemento;
                                // Operacionesconderivados has no text field besides Version.
                                operacionesconderivados.Version = EliminaCaracteresEspeciales(operacionesconderivados.Version);
                                break;

                            case RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO:
                                Entities.Retenciones.Complemento.SectorFinancieroEntity sectorfinanciero = (Entities.Retenciones.Complemento.SectorFinancieroEntity)complemento;
                                sectorfinanciero.DescripFideicom = EliminaCaracteresEspeciales(sectorfinanciero.DescripFideicom);
                                sectorfinanciero.IdFideicom = EliminaCaracteresEspeciales(sectorfinanciero.IdFideicom);
                                sectorfinanciero.NomFideicom = EliminaCaracteresEspeciales(sectorfinanciero.NomFideicom);
                                sectorfinanciero.Version = EliminaCaracteresEspeciales(sectorfinanciero.Version);
                                break;
                        }
                    }
                }
            }
            return Comprobante;
        }

        /// <summary>
        /// Null and empty values are returned unchanged. Otherwise pipes are removed, tabs,
        /// vertical tabs, line breaks, form feeds and NULs become spaces, the ends are trimmed, and
        /// runs of spaces are collapsed. Example: " A|B\t\tC " becomes " AB  C ", then "AB  C",
        /// then "AB C".
        /// </summary>
        private string EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
                //Eliminamos el pipe
                Field = Field.Replace("|", "");
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\v", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                Field = Field.Replace("\0", " ");
                Field = Field.Trim();
                //Eliminamos dos espacios por 1
                while (Field.Contains("  "))
                    Field = Field.Replace("  ", " ");
            }
            // Returns the cleaned text. Callers assign it back to the same field, which is how the
            // cleaning changes the entity in place.
            return Field;
        }
        #endregion
    }
}
