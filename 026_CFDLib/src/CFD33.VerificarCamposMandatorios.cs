/*
 * Checks a Comprobante for required values by walking its header, related documents, issuer,
 * receiver, each concept with its taxes, customs entries, property account and parts, and then the
 * document-level taxes. A failed check does not stop the walk; it appends a dotted field name to
 * one shared list, so one call reports every gap found. If the list ends non-empty, the method
 * throws a single Exception whose message joins those names; otherwise it returns without changing
 * the comprobante.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Enums;
using lib_q.Catalogos;
using lib_r.Request;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Verifica que se los campos minimos
        /// </summary>
        /// <param name="comprobante"></param>
        public void VerificarCamposMandatorios(Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            try
            {
                // Holds the names of failed fields in the order they are checked. Nothing is
                // removed or merged, so the same name can appear more than once; for example, two
                // concepts with empty Descripcion add "Concepto.Descripcion" twice.
                List<string> masters = new List<string>();

                #region "valida Comprobante"
                // A null comprobante skips every other check and yields only "Comprobante" in the
                // message.
                if (comprobante != null)
                {

                    // The header text fields below treat a null or empty value as missing. Sello is
                    // compared only with string.Empty: it is still null here, as the seal is made
                    // after this check.
                    if (string.IsNullOrEmpty(comprobante.Version)) masters.Add("Version");
                    if (comprobante.Fecha.ToString("yyyy-MM-dd") == string.Empty) masters.Add("Fecha");
                    if (comprobante.Sello == string.Empty) masters.Add("Sello");
                    if (string.IsNullOrEmpty(comprobante.NoCertificado)) masters.Add("NoCertificado");
                    if (string.IsNullOrEmpty(comprobante.Certificado)) masters.Add("Certificado");
                    // Only a negative SubTotal is reported; zero passes.
                    if (comprobante.SubTotal < 0) masters.Add("SubTotal");
                    if (string.IsNullOrEmpty(comprobante.Moneda)) masters.Add("Moneda");
                    if (string.IsNullOrEmpty(comprobante.TipoDeComprobante)) masters.Add("TipoDeComprobante");
                    if (string.IsNullOrEmpty(comprobante.LugarExpedicion)) masters.Add("LugarExpedicion");

                    #region "Valida CFDI Relacionados"
                    // The related-documents checks run only when both the container and its
                    // CfdiRelacionado list are present; if either is null, nothing is reported for
                    // this section.
                    if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    {
                        // Many checks below compare with string.Empty alone, so an empty string is
                        // reported but a null value passes.
                        if (comprobante.CfdiRelacionados.TipoRelacion == string.Empty) masters.Add("CfdiRelacionados.TipoRelacion");
                        if (comprobante.CfdiRelacionados.CfdiRelacionado == null && comprobante.CfdiRelacionados.CfdiRelacionado.Count < 0) masters.Add("CfdiRelacionados.CfdiRelacionado");
                    }
                    #endregion

                    #region "Valida Emisor"
                    // A missing Emisor is reported as a whole; its Rfc and RegimenFiscal are
                    // checked only when the object exists. The Receptor block below follows the
                    // same pattern.
                    if (comprobante.Emisor != null)
                    {
                        if (comprobante.Emisor.Rfc == string.Empty) masters.Add("Emisor.Rfc");
                        if (comprobante.Emisor.RegimenFiscal == string.Empty) masters.Add("Emisor.RegimenFiscal");
                    }
                    else
                    {
                        masters.Add("Emisor");
                    }
                    #endregion

                    #region "Valida Receptor
                    if (comprobante.Receptor != null)
                    {
                        if (comprobante.Receptor.Rfc == string.Empty) masters.Add("Receptor.Rfc");
                        if (comprobante.Receptor.UsoCFDI == string.Empty) masters.Add("Receptor.UsoCFDI");
                    }
                    else
                    {
                        masters.Add("Receptor");
                    }
                    #endregion

                    #region "Valida Conceptos"
                    // A null Conceptos is reported as "Conceptos", and an existing but empty
                    // Concepto list as "Conceptos.Concepto". At least one concept is therefore
                    // required.
                    if (comprobante.Conceptos != null)
                    {
                        if (comprobante.Conceptos.Concepto.Count > 0)
                        {
                            // Entries added inside this loop carry no concept index, so the
                            // message names the field but not which concept failed.
                            foreach (Concepto detalle in comprobante.Conceptos.Concepto)
                            {
                                if (detalle.ClaveProdServ == string.Empty) masters.Add("Concepto.ClaveProdServ");
                                // A Cantidad of zero is reported; a negative quantity passes this
                                // check.
                                if (detalle.Cantidad == 0) masters.Add("Concepto.Cantidad");
                                if (detalle.ClaveUnidad == string.Empty) masters.Add("Concepto.ClaveUnidad");
                                if (detalle.Descripcion == string.Empty) masters.Add("Concepto.Descripcion");
                                // A zero ValorUnitario is allowed when TipoDeComprobante is "3" or
                                // "T", or when a Complemento with RecepcionPagos is present. For
                                // example, type "I", ValorUnitario 0 and no Complemento adds
                                // "Concepto.ValorUnitario". Importe below uses the same
                                // exemptions.
                                if (detalle.ValorUnitario == 0 && comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                    if(comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                        masters.Add("Concepto.ValorUnitario");
                                if (detalle.Importe == 0 && comprobante.TipoDeComprobante != "3" && comprobante.TipoDeComprobante != "T")
                                    if (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null)
                                        masters.Add("Concepto.Importe");

                                #region "Impuestos x cada concepto"
                                if (detalle.Impuestos != null)
                                {
                                    #region "Traslados"
                                    // Transfer taxes per concept are checked for Base, Impuesto
                                    // and TipoFactor only; TasaOCuota and Importe are not checked
                                    // here, unlike withholdings below.
                                    if (detalle.Impuestos.Traslados != null && detalle.Impuestos.Traslados.Traslado.Count > 0)
                                    {
                                        foreach (Traslado impuesto in detalle.Impuestos.Traslados.Traslado)
                                        {
                                            if (impuesto.Base == 0) masters.Add("Traslado.Base");
                                            if (impuesto.Impuesto == string.Empty) masters.Add("Traslado.Impuesto");
                                            if (impuesto.TipoFactor == string.Empty) masters.Add("Traslado.TipoFactor");

                                        }
                                    }
                                    #endregion

                                    #region "Retencione"
                                    // Withholdings per concept also require a non-zero TasaOCuota
                                    // and Importe. A zero Base is reported, but a negative one
                                    // passes.
                                    if (detalle.Impuestos.Retenciones != null && detalle.Impuestos.Retenciones.Retencion.Count > 0)
                                    {
                                        foreach (Retencion impuesto in detalle.Impuestos.Retenciones.Retencion)
                                        {
                                            if (impuesto.Base == 0) masters.Add("Retencion.Base");
                                            if (impuesto.Impuesto == string.Empty) masters.Add("Retencion.Impuesto");
                                            if (impuesto.TipoFactor == string.Empty) masters.Add("Retencion.TipoFactor");
                                            if (impuesto.TasaOCuota == 0) masters.Add("Retencion.TasaOCuota");
                                            if (impuesto.Importe == 0) masters.Add("Retencion.Importe");
                                        }
                                    }
                                    #endregion
                                }
                                #endregion

                                #region "InformacionAduanera"
                                // Each customs entry with an empty NumeroPedimento adds its own
                                // entry, so three such entries add the name three times.
                                if (detalle.InformacionAduanera != null && detalle.InformacionAduanera.Count > 0)
                                {
                                    foreach (InformacionAduanera info in detalle.InformacionAduanera)
                                        if (info.NumeroPedimento == string.Empty) masters.Add("InformacionAduanera.NumeroPedimento");
                                }
                                #endregion

                                #region "CuentaPredial"
                                // The property account is optional; only an existing one with an
                                // empty Numero is reported.
                                if (detalle.CuentaPredial != null)
                                    if (detalle.CuentaPredial.Numero == string.Empty) masters.Add("CuentaPredial.Numero");
                                #endregion

                                #region "Partes"
                                if (detalle.Parte != null && detalle.Parte.Count > 0)
                                {
                                    foreach (Parte parte in detalle.Parte)
                                    {
                                        if (parte.ClaveProdServ == string.Empty) masters.Add("Parte.ClaveProdServ");
                                        // Any part quantity below one millionth is reported,
                                        // including zero and negatives: 0.0000005 is reported,
                                        // while 0.000001 passes.
                                        if (parte.Cantidad < (decimal)0.000001) masters.Add("Parte.Cantidad");
                                        if (parte.Descripcion == string.Empty) masters.Add("Parte.Descripcion");

                                        #region "Parte -> InformacionAduanera"
                                        if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                        {
                                            // Customs entries of parts are reported under the same
                                            // name as those of concepts, so the message does not
                                            // show which level they came from.
                                            foreach (InformacionAduanera inf in parte.InformacionAduanera )
                                                if (inf.NumeroPedimento == string.Empty) masters.Add("InformacionAduanera.NumeroPedimento");
                                        }
                                        #endregion
                                    }

                                }
                                #endregion
                            }
                        }
                        else
                        {
                            masters.Add("Conceptos.Concepto");
                        }
                    }
                    else
                    {
                        masters.Add("Conceptos");
                    }
                    #endregion

                    #region "Verifica los impuestos de tipo global"
                    // Document-level taxes are optional as a whole. The names used here match the
                    // per-concept ones, so "Retencion.Importe" may come from either level.
                    if (comprobante.Impuestos != null)
                    {
                        // Global withholdings are checked for Impuesto and Importe only; Base and
                        // TipoFactor are not read at this level.
                        if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            foreach (Retencion impuesto in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                if (impuesto.Impuesto == string.Empty) masters.Add("Retencion.Impuesto");
                                if (impuesto.Importe == 0) masters.Add("Retencion.Importe");
                            }
                        }

                        // Global transfers are checked for Impuesto and TipoFactor only.
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            foreach (Traslado impuesto in comprobante.Impuestos.Traslados.Traslado)
                            {
                                if (impuesto.Impuesto == string.Empty) masters.Add("Traslado.Impuesto");
                                if (impuesto.TipoFactor == string.Empty) masters.Add("Traslado.TipoFactor");
                            }
                        }
                    }
                    #endregion                   

                }
                else
                {
                    masters.Add("Comprobante");
                }
                #endregion

                // All findings are raised together in one exception. For example, a comprobante
                // with no Emisor and no Receptor gives "Faltan Campos mandatorios: Emisor,
                // Receptor".
                if (masters.Count > 0)
                {
                    string mensajeMostrar = "Faltan Campos mandatorios: " + String.Join(", ", masters.ToArray());
                    throw new Exception(mensajeMostrar);
                }               
            }
            catch (Exception ex )
            {
                // Every exception, whether the one built above or one raised while reading the
                // object graph, is passed on to the caller with the same message.
                throw ex;
            }
        }
    }    
}
