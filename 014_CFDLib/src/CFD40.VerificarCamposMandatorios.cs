/*
 * Checks that a CFDI 4.0 Comprobante has its required data before further processing, walking the
 * header, issuer, receiver, each concept with its taxes, customs entries and parts, and the
 * document-level taxes. Every failed check appends a dotted field name to a single list instead of
 * stopping, so one call reports all gaps together. When the list ends up non-empty, the method
 * throws one exception whose message joins those names. The method keeps no state between calls;
 * the only output is either a normal return or that exception.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Xml.Xsl;

using Ionic.Zip;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Schema;
using System.Linq.Expressions;
using DevExpress.XtraCharts;
using DevExpress.XtraReports.UI;
using DevExpress.Printing;
using DevExpress.XtraPrinting;
using DevExpress.XtraPrinting.BarCode;
using System.ServiceModel;
using System.ServiceModel.Configuration;
using System.Drawing.Printing;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Prng;
using Org.BouncyCastle.Crypto.Signers;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.Crypto.Parameters;
using System.Web.UI.WebControls;
namespace CFDLib
{
    public partial class CFD40
    {
        #region VerificarCamposMandatorios
        /// <summary>
        /// Passing means returning normally; failing means a System.Exception whose message names
        /// every missing field. Callers must catch it to learn what is wrong. The configuracion
        /// argument is not read by the checks below.
        /// </summary>
        public void VerificarCamposMandatorios(Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            try
            {
                // Collects the names of failed checks in the order they are tested, which is also
                // the order they appear in the final message.
                List<string> lMancantes = new List<string>();

                // A null comprobante skips every other check and yields just "Comprobante" in the
                // list.
                if (comprobante != null)
                {
                    // String fields count as missing when they are null or empty. Sello is the
                    // exception: it is computed after this check, so a new invoice has none yet.
                    if (string.IsNullOrEmpty(comprobante.Version))
                        lMancantes.Add("Version");

                    if (comprobante.Fecha.ToString("yyyy-MM-dd") == string.Empty)
                        lMancantes.Add("Fecha");

                    if (comprobante.Sello == string.Empty)
                        lMancantes.Add("Sello");

                    if (string.IsNullOrEmpty(comprobante.NoCertificado))
                        lMancantes.Add("NoCertificado");

                    if (string.IsNullOrEmpty(comprobante.Certificado))
                        lMancantes.Add("Certificado");

                    // Only a negative subtotal is rejected, so a subtotal of exactly 0 passes.
                    if (comprobante.SubTotal < 0)
                        lMancantes.Add("SubTotal");

                    if (string.IsNullOrEmpty(comprobante.Moneda))
                        lMancantes.Add("Moneda");

                    if (string.IsNullOrEmpty(comprobante.TipoDeComprobante))
                        lMancantes.Add("TipoDeComprobante");

                    if (string.IsNullOrEmpty(comprobante.LugarExpedicion))
                        lMancantes.Add("LugarExpedicion");

                    // Related-document checks run only when both the container and its inner list
                    // exist; an invoice without related documents adds nothing here.
                    if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    {
                        if (comprobante.CfdiRelacionados.TipoRelacion == string.Empty)
                            lMancantes.Add("CfdiRelacionados.TipoRelacion");

                        if (comprobante.CfdiRelacionados.CfdiRelacionado == null && comprobante.CfdiRelacionados.CfdiRelacionado.Count < 0)
                            lMancantes.Add("CfdiRelacionados.CfdiRelacionado");
                    }

                    // A null Emisor adds the single name "Emisor" and none of its field names, so
                    // the message shows whichever level failed first.
                    if (comprobante.Emisor != null)
                    {
                        if (comprobante.Emisor.Rfc == string.Empty)
                            lMancantes.Add("Emisor.Rfc");

                        if (comprobante.Emisor.Nombre == string.Empty)
                            lMancantes.Add("Emisor.Nombre");

                        if (comprobante.Emisor.RegimenFiscal == string.Empty)
                            lMancantes.Add("Emisor.RegimenFiscal");
                    }
                    else
                        lMancantes.Add("Emisor");

                    // Same pattern as Emisor: either "Receptor" alone or the names of its empty
                    // fields.
                    if (comprobante.Receptor != null)
                    {
                        if (comprobante.Receptor.Rfc == string.Empty)
                            lMancantes.Add("Receptor.Rfc");

                        if (comprobante.Receptor.Nombre == string.Empty)
                            lMancantes.Add("Receptor.Nombre");

                        if (comprobante.Receptor.DomicilioFiscalReceptor == string.Empty)
                            lMancantes.Add("Receptor.DomicilioFiscalReceptor");

                        if (comprobante.Receptor.RegimenFiscalReceptor == string.Empty)
                            lMancantes.Add("Receptor.RegimenFiscalReceptor");

                        if (comprobante.Receptor.UsoCFDI == string.Empty)
                            lMancantes.Add("Receptor.UsoCFDI");
                    }
                    else
                        lMancantes.Add("Receptor");

                    // A missing Conceptos node and an empty concept list give different names
                    // ("Conceptos" versus "Conceptos.Concepto").
                    if (comprobante.Conceptos != null)
                    {
                        if (comprobante.Conceptos.Concepto.Count > 0)
                        {
                            // Names added inside this loop carry no concept index, so a name
                            // repeats once per failing concept: two concepts with empty
                            // ClaveProdServ put "Concepto.ClaveProdServ" in the message twice.
                            foreach (CFDLib.Entities.Cfd40.Concepto concepto in comprobante.Conceptos.Concepto)
                            {
                                if (concepto.ClaveProdServ == string.Empty)
                                    lMancantes.Add("Concepto.ClaveProdServ");

                                // Quantity must be non-zero; unlike Parte.Cantidad, there is no
                                // tolerance and negative values pass.
                                if (concepto.Cantidad == 0)
                                    lMancantes.Add("Concepto.Cantidad");

                                if (concepto.ClaveUnidad == string.Empty)
                                    lMancantes.Add("Concepto.ClaveUnidad");

                                if (concepto.Descripcion == string.Empty)
                                    lMancantes.Add("Concepto.Descripcion");

                                // A zero unit price is accepted in three cases; it is flagged only
                                // when all three exceptions below fail.
                                if (concepto.ValorUnitario == 0)
                                {
                                    // Comprobantes typed "3" or "T" may carry zero-valued
                                    // concepts, so both the price and amount checks are skipped
                                    // for them.
                                    if (comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                    {
                                        // A comprobante whose Complemento holds RecepcionPagos is
                                        // also exempt from zero price and amount checks.
                                        if (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                        {
                                            lMancantes.Add("Concepto.ValorUnitario");
                                        }
                                    }
                                }

                                // Applies the same three exemptions as the unit-price check, so a
                                // concept can be flagged for Importe without being flagged for
                                // ValorUnitario only when its price is non-zero.
                                if (concepto.Importe == 0)
                                {
                                    if (comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                    {
                                        if (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                        {
                                            lMancantes.Add("Concepto.Importe");
                                        }
                                    }
                                }
                                // Concept taxes are optional; checks apply only to the entries
                                // that are present.
                                if (concepto.Impuestos != null)
                                {
                                    // Transferred taxes are checked for Base, Impuesto and
                                    // TipoFactor only; rate and amount are not required here.
                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0)
                                    {
                                        foreach (Traslado v in concepto.Impuestos.Traslados.Traslado)
                                        {
                                            // A zero base is flagged even though the concept
                                            // itself may have passed with zero amounts.
                                            if (v.Base == 0)
                                                lMancantes.Add("Traslado.Base");

                                            if (v.Impuesto == string.Empty)
                                                lMancantes.Add("Traslado.Impuesto");

                                            if (v.TipoFactor == string.Empty)
                                                lMancantes.Add("Traslado.TipoFactor");
                                        }
                                    }

                                    // Withheld taxes are checked more strictly than transferred
                                    // ones: rate and amount must also be non-zero.
                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0)
                                    {
                                        foreach (Retencion v in concepto.Impuestos.Retenciones.Retencion)
                                        {
                                            if (v.Base == 0)
                                                lMancantes.Add("Retencion.Base");

                                            if (v.Impuesto == string.Empty)
                                                lMancantes.Add("Retencion.Impuesto");

                                            if (v.TipoFactor == string.Empty)
                                                lMancantes.Add("Retencion.TipoFactor");

                                            // A zero rate counts as missing for a withholding, so
                                            // a 0-rate withholding line is always rejected.
                                            if (v.TasaOCuota == 0)
                                                lMancantes.Add("Retencion.TasaOCuota");

                                            if (v.Importe == 0)
                                                lMancantes.Add("Retencion.Importe");
                                        }
                                    }
                                }

                                // Customs entries are optional, but each present entry needs a
                                // non-empty NumeroPedimento.
                                if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                                {
                                    foreach (CFDLib.Entities.Cfd40.InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
                                    {
                                        if (informacionAduanera.NumeroPedimento == string.Empty)
                                            lMancantes.Add("InformacionAduanera.NumeroPedimento");
                                    }
                                }

                                // Only a present CuentaPredial is checked; a null one adds
                                // nothing.
                                if (concepto.CuentaPredial != null && concepto.CuentaPredial.Numero == string.Empty)
                                    lMancantes.Add("CuentaPredial.Numero");

                                // Parts are checked with their own rules and their own name
                                // prefixes, separate from the parent concept.
                                if (concepto.Parte != null && concepto.Parte.Count > 0)
                                {
                                    foreach (Parte parte in concepto.Parte)
                                    {
                                        if (parte.ClaveProdServ == string.Empty)
                                            lMancantes.Add("Parte.ClaveProdServ");

                                        // Uses a small threshold instead of an exact zero test, so
                                        // 0, negatives and values like 0.0000005 all count as
                                        // missing while 0.000001 passes.
                                        if (parte.Cantidad < 0.000001)
                                            lMancantes.Add("Parte.Cantidad");

                                        if (parte.Descripcion == string.Empty)
                                            lMancantes.Add("Parte.Descripcion");

                                        // Customs entries of a part reuse the concept-level name,
                                        // so the message cannot tell whether a concept or a part
                                        // lacked the pedimento number.
                                        if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                        {
                                            foreach (CFDLib.Entities.Cfd40.InformacionAduanera informacionAduanera in parte.InformacionAduanera)
                                            {
                                                if (informacionAduanera.NumeroPedimento == string.Empty)
                                                    lMancantes.Add("InformacionAduanera.NumeroPedimento");
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                            lMancantes.Add("Conceptos.Concepto");
                    }
                    else
                        lMancantes.Add("Conceptos");

                    // Document-level taxes are optional; a null Impuestos adds no names.
                    if (comprobante.Impuestos != null)
                    {
                        // Document-level withholdings need only Impuesto and a non-zero Importe;
                        // their names match the concept-level ones, so the message does not say
                        // which level failed.
                        if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            foreach (Retencion retencion in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                if (retencion.Impuesto == string.Empty)
                                    lMancantes.Add("Retencion.Impuesto");

                                if (retencion.Importe == 0)
                                    lMancantes.Add("Retencion.Importe");
                            }
                        }


                        // Document-level transfers are checked for Impuesto and TipoFactor only.
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            foreach (Traslado traslado in comprobante.Impuestos.Traslados.Traslado)
                            {
                                if (traslado.Impuesto == string.Empty)
                                    lMancantes.Add("Traslado.Impuesto");

                                if (traslado.TipoFactor == string.Empty)
                                    lMancantes.Add("Traslado.TipoFactor");
                            }
                        }
                    }
                }
                else
                    lMancantes.Add("Comprobante");

                // For example, a comprobante missing Moneda and Emisor yields "Faltan Campos
                // mandatorios: Moneda, Emisor", since Moneda is tested first.
                if (lMancantes.Count > 0)
                    throw new Exception("Faltan Campos mandatorios: " + string.Join(", ", lMancantes.ToArray()));
            }
            catch (Exception ex)
            {
                // Rethrows both the validation exception built above and any exception raised
                // while reading the object graph, so callers see either kind through the same
                // path.
                throw ex;
            }
        }
        #endregion
    }
}
