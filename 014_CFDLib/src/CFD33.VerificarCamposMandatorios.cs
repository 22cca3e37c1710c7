/*
 * Validates a Comprobante object graph by walking it top-down: the header values, related
 * documents, Emisor, Receptor, each Concepto with its taxes, customs entries, property account and
 * Partes, and finally the document-level taxes. A failed check does not stop the walk; it appends
 * a dotted field name to one list, so a single call reports every gap it finds. If the list is
 * non-empty at the end, the method throws a plain Exception whose message joins those names.
 * Otherwise it returns normally. It only reads the object and uses no fields of the class.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using Ionic.Zip;
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Linq;

namespace CFDLib
{
    public partial class CFD33
    {

       /// <summary>
       /// Success and failure are signalled only through exceptions: a normal return means every
       /// check passed. Callers must catch Exception and read its message to learn which fields
       /// failed, listed in the order the checks ran.
       /// </summary>
       public void VerificarCamposMandatorios(Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            try
            {
                // Names are appended in check order and never de-duplicated. Two concepts that
                // both lack ClaveProdServ add "Concepto.ClaveProdServ" twice, and neither entry
                // says which concept it came from.
                var listaCampos = new List<string>();
                // A null comprobante skips every other check, so the message then names only
                // "Comprobante".
                if (comprobante != null)
                {
                    #region Campos mandatorios comprobantes
                    // The header string tests below treat a null or empty value as missing; a
                    // whitespace value is not reported as missing. Sello is the exception: it is
                    // computed after this check, so a new invoice has none yet.
                    if (string.IsNullOrEmpty(comprobante.Version))
                    {
                        listaCampos.Add("Version");
                    }
                    if (comprobante.Fecha.ToString("yyyy-MM-dd") == string.Empty)
                    {
                        listaCampos.Add("Fecha");
                    }
                    if (comprobante.Sello == string.Empty)
                    {
                       listaCampos.Add("Sello");
                    }
                    if (string.IsNullOrEmpty(comprobante.NoCertificado))
                    {
                        listaCampos.Add("NoCertificado");
                    }
                    if (string.IsNullOrEmpty(comprobante.Certificado))
                    {
                      listaCampos.Add("Certificado");
                     }
                    // Only a negative subtotal is reported. SubTotal 0 is accepted, while -0.01
                    // adds "SubTotal".
                    if (comprobante.SubTotal < 0m)
                    {
                     listaCampos.Add("SubTotal");
                    }
                    if (string.IsNullOrEmpty(comprobante.Moneda))
                    {
                      listaCampos.Add("Moneda");
                    }
                    if (string.IsNullOrEmpty(comprobante.TipoDeComprobante))
                    {
                       listaCampos.Add("TipoDeComprobante");
                    }
                    if (string.IsNullOrEmpty(comprobante.LugarExpedicion))
                    {
                       listaCampos.Add("LugarExpedicion");
                    }

                    // Related documents are optional: nothing is checked unless both the
                    // CfdiRelacionados wrapper and its CfdiRelacionado list exist. Inside this
                    // block the list is already known to be non-null, so the second test reports
                    // only an empty list. TipoRelacion is reported only when it equals the empty
                    // string; a null value passes.
                    if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    {
                        if (comprobante.CfdiRelacionados.TipoRelacion == string.Empty)
                        {
                            listaCampos.Add("CfdiRelacionados.TipoRelacion");
                        }
                        if (comprobante.CfdiRelacionados.CfdiRelacionado == null || comprobante.CfdiRelacionados.CfdiRelacionado.Count == 0)
                        {
                            listaCampos.Add("CfdiRelacionados.CfdiRelacionado");
                        }
                    }
                    // A missing Emisor is reported as the single name "Emisor", and its fields are
                    // not examined. Rfc and RegimenFiscal are compared only to string.Empty, so
                    // null values pass.
                    if (comprobante.Emisor != null)
                    {
                        if (comprobante.Emisor.Rfc == string.Empty)
                        {
                            listaCampos.Add("Emisor.Rfc");
                        }
                        if (comprobante.Emisor.RegimenFiscal == string.Empty)
                        {
                            listaCampos.Add("Emisor.RegimenFiscal");
                        }

                    }
                    else
                    {
                        listaCampos.Add("Emisor");
                    }

                    // Same pattern as Emisor: a null Receptor adds "Receptor", and Rfc and UsoCFDI
                    // are flagged only when they are exactly empty.
                    if (comprobante.Receptor != null)
                    {
                        if (comprobante.Receptor.Rfc == string.Empty)
                        {
                            listaCampos.Add("Receptor.Rfc");
                        }
                        if (comprobante.Receptor.UsoCFDI == string.Empty)
                        {
                            listaCampos.Add("Receptor.UsoCFDI");
                        }

                    }
                    else
                    {
                        listaCampos.Add("Receptor");
                    }
                    // At least one concept is required. A null Conceptos adds "Conceptos", and a
                    // present Conceptos with zero entries adds "Conceptos.Concepto".
                    if (comprobante.Conceptos != null)
                    {
                        if (comprobante.Conceptos.Concepto.Count > 0) {

                            foreach (var concepto in comprobante.Conceptos.Concepto)
                            {
                                if (concepto.ClaveProdServ == string.Empty)
                                {
                                    listaCampos.Add("Concepto.ClaveProdServ");
                                }
                                // Only an exact zero quantity is reported. A negative Cantidad
                                // passes here, unlike the stricter Parte check below.
                                if (concepto.Cantidad == 0m)
                                {
                                    listaCampos.Add("Concepto.Cantidad");
                                }
                                if (concepto.ClaveUnidad == string.Empty)
                                {
                                    listaCampos.Add("Concepto.ClaveUnidad");
                                }
                                if (concepto.Descripcion == string.Empty)
                                {
                                    listaCampos.Add("Concepto.Descripcion");
                                }

                                // A zero ValorUnitario is tolerated when TipoDeComprobante is "3"
                                // or "T", or when the comprobante carries a RecepcionPagos
                                // complement. Example: type "I" with ValorUnitario 0 and no
                                // Complemento adds "Concepto.ValorUnitario", while the same
                                // concept with Complemento.RecepcionPagos set adds nothing.
                                if (concepto.ValorUnitario == 0m && comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                {
                                    if (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                    {
                                        listaCampos.Add("Concepto.ValorUnitario");
                                    }
                                }
                                // Importe gets the same three exemptions but is tested
                                // independently of ValorUnitario. A concept may therefore be
                                // reported for one, both or neither.
                                if (concepto.Importe == 0m && comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                {
                                    if (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                    {
                                        listaCampos.Add("Concepto.Importe");
                                    }
                                }
                                // Concept taxes are optional, and each list is checked only when
                                // it is present and non-empty. Transfers are checked for Base,
                                // Impuesto and TipoFactor. Retentions are checked for those three
                                // and must also have a non-zero TasaOCuota and Importe.
                                if (concepto.Impuestos != null)
                                {
                                    if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0)
                                    {
                                        foreach (var traslado in concepto.Impuestos.Traslados.Traslado)
                                        {
                                            // Only a zero Base is reported; a negative Base
                                            // passes.
                                            if (traslado.Base == 0m)
                                            {
                                                listaCampos.Add("Traslado.Base");
                                            }
                                            if (traslado.Impuesto == string.Empty)
                                            {
                                                listaCampos.Add("Traslado.Impuesto");
                                            }
                                            if (traslado.TipoFactor == string.Empty)
                                            {
                                                listaCampos.Add("Traslado.TipoFactor");
                                            }
                                        }
                                    }
                                    if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0)
                                    {
                                        foreach (var retencion in concepto.Impuestos.Retenciones.Retencion)
                                        {
                                            if (retencion.Base == 0m)
                                            {
                                                listaCampos.Add("Retencion.Base");
                                            }
                                            if (retencion.Impuesto == string.Empty)
                                            {
                                                listaCampos.Add("Retencion.Impuesto");
                                            }
                                            if (retencion.TipoFactor == string.Empty)
                                            {
                                                listaCampos.Add("Retencion.TipoFactor");
                                            }
                                            // Transfers have no rate or amount check, so a
                                            // transfer with TasaOCuota 0 passes, while a retention
                                            // with the same rate adds "Retencion.TasaOCuota".
                                            if (retencion.TasaOCuota == 0m)
                                            {
                                                listaCampos.Add("Retencion.TasaOCuota");
                                            }
                                            if (retencion.Importe == 0m)
                                            {
                                                listaCampos.Add("Retencion.Importe");
                                            }
                                        }
                                    }
                                }
                                // Customs entries on the concept are optional, and each present
                                // entry must have a NumeroPedimento that is not exactly empty.
                                // Entries under Parte use the same name, so the message cannot
                                // tell the two levels apart.
                                if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count() > 0)
                                {
                                    foreach (var informacionAduanera in concepto.InformacionAduanera)
                                    {
                                        if (informacionAduanera.NumeroPedimento == string.Empty)
                                        {
                                            listaCampos.Add("InformacionAduanera.NumeroPedimento");
                                        }
                                    }
                                }
                                // The property account is optional; when it is present, only its
                                // Numero is checked.
                                if (concepto.CuentaPredial != null)
                                {
                                    if (concepto.CuentaPredial.Numero == string.Empty)
                                    {
                                        listaCampos.Add("CuentaPredial.Numero");
                                    }
                                }
                                // Each Parte needs a ClaveProdServ, a Descripcion, a quantity of
                                // at least 0.000001 and, for each customs entry it carries, a
                                // NumeroPedimento.
                                if (concepto.Parte != null && concepto.Parte.Count() > 0)
                                {
                                    foreach (var parte in concepto.Parte)
                                    {
                                        if (parte.ClaveProdServ == string.Empty)
                                        {
                                            listaCampos.Add("Parte.ClaveProdServ");
                                        }
                                        // This threshold also rejects negatives and tiny
                                        // positives. Cantidad 0.0000005 or -1 adds
                                        // "Parte.Cantidad", while 0.000001 passes.
                                        if (parte.Cantidad < 0.000001m)
                                        {
                                            listaCampos.Add("Parte.Cantidad");
                                        }
                                        if (parte.Descripcion == string.Empty)
                                        {
                                            listaCampos.Add("Parte.Descripcion");
                                        }
                                        if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count() > 0)
                                        {
                                            foreach (var informacionAduanera in parte.InformacionAduanera)
                                            {
                                                if (informacionAduanera.NumeroPedimento == string.Empty)
                                                {
                                                    listaCampos.Add("InformacionAduanera.NumeroPedimento");
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            listaCampos.Add("Conceptos.Concepto");
                        }
                    }
                    else
                    {
                        listaCampos.Add("Conceptos");
                    }
                    // Document-level taxes are optional and checked more loosely than concept
                    // taxes: retentions need only an Impuesto and a non-zero Importe, and
                    // transfers need only an Impuesto and a TipoFactor. The names match those used
                    // for concept-level taxes, so "Retencion.Impuesto" may come from either level.
                    if (comprobante.Impuestos != null)
                    {
                        if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            foreach (var retencion in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                if (retencion.Impuesto == string.Empty)
                                {
                                    listaCampos.Add("Retencion.Impuesto");
                                }
                                if (retencion.Importe == 0m)
                                {
                                    listaCampos.Add("Retencion.Importe");
                                }
                            }
                        }
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            foreach (var traslado in comprobante.Impuestos.Traslados.Traslado)
                            {
                                if (traslado.Impuesto == string.Empty)
                                {
                                    listaCampos.Add("Traslado.Impuesto");
                                }
                                if (traslado.TipoFactor == string.Empty)
                                {
                                    listaCampos.Add("Traslado.TipoFactor");
                                }
                            }
                        }
                    }
                    #endregion
                }
                else
                {
                    listaCampos.Add("Comprobante");
                }

                // A complete comprobante throws nothing; otherwise all collected names go into one
                // message. Example: every header field set, Emisor null, Receptor valid, Conceptos
                // null and Impuestos null produce "Faltan Campos mandatorios: Emisor, Conceptos".
                if (listaCampos.Count > 0)
                {
                    throw new Exception("Faltan Campos mandatorios: " + string.Join(", ", listaCampos.ToArray()));
                }
            }
            catch (Exception ex)
            {
                
                // Everything thrown inside the try block reaches the caller through this rethrow,
                // both the summary exception above and any exception raised while reading the
                // object graph.
                throw ex;
            }
        }

    }
}
