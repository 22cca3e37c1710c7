/*
 * Flattens a Comprobante and its complements into one pipe-delimited string by handing each
 * applicable value, in a fixed order, to AddToList, which fills the shared _fields list, and
 * joining that list at the end. The order is the whole contract: header attributes, related
 * documents, issuer, receiver, each concept with its taxes and per-concept data, voucher-level
 * taxes, then each complement block in turn, so moving or dropping one value changes the result.
 * Amounts are rendered with N-format strings whose decimal counts come from the
 * ConfiguracionEntity, and their comma group separators are stripped. Optional values are left out
 * rather than written empty, under tests that vary by field and by voucher type. The local-tax
 * block also writes recomputed totals back into the Comprobante, so the call changes its input as
 * well as reading it.
 */
using System;
using System.Xml.Serialization;
using System.Management;
using System.Collections.Generic;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.Complementos;
using System.Linq;
using System.Linq.Expressions;
using System.Text.RegularExpressions;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Entities.NotariosPublicosEntity;
using CFDLib.Enumerations;
using CFDLib.Entities;
using System.ServiceModel.Channels;
using System.Runtime.Serialization.Formatters.Binary;
using CFDLib.Entities.Complementos.Nomina12;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Works in three stages: it recreates _fields, appends every applicable value in sequence
        /// through AddToList, and joins the list into the result. Two number formats drive the
        /// amounts: formato, built from CantidadDecimalesPorMoneda, for voucher-level money, and
        /// formatoConc, built from CantidadDecimalesEnCFD, for concepts and complements. The
        /// comprobante, its Emisor, Receptor and Conceptos, and the configuracion must all be
        /// non-null, because they are read directly without being tested first.
        /// </summary>
        public string GeneraCadena(Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            // Assigned only after every block below has run; if any step throws, the catch
            // rethrows, so a caller never receives a partial string.
            String cadena;
            try
            {
                // Builds a standard numeric format string such as "N2" when
                // CantidadDecimalesPorMoneda is 2. With it, 1234.5 renders as 1,234.50 in a
                // culture that groups with commas, and the Replace(",", "") applied throughout
                // then leaves 1234.50.
                String formato = string.Format("N{0}", configuracion.CantidadDecimalesPorMoneda);
                //Por cada atributo hay que agregarlo a lista para despues crear la cadena        
                _fields = new List<string>();
                // The list was recreated just above, so each call starts empty and nothing from an
                // earlier call on the same instance reaches this result. Version is the first
                // value handed to AddToList.
                AddToList(comprobante.Version);
                // Serie and Folio are skipped only when null; an empty Serie is still passed on,
                // and whatever happens to it is up to AddToList.
                if (comprobante.Serie != null) { AddToList(comprobante.Serie); }
                if (comprobante.Folio != null) { AddToList(comprobante.Folio.ToString()); }
                // The "s" pattern gives the sortable yyyy-MM-ddTHH:mm:ss shape, which does not
                // depend on the current culture and has no fractional seconds or time-zone offset.
                AddToList(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-'));
                // FormaPago is left out when it is null or empty, and also for voucher types N, T
                // and P. The third argument of String.Compare makes these type tests ignore case,
                // so "n" counts the same as "N".
                if (!String.IsNullOrEmpty(comprobante.FormaPago) && String.Compare(comprobante.TipoDeComprobante, "N", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    AddToList(comprobante.FormaPago);
                }
                // NoCertificado is written unconditionally, so it always sits between the optional
                // FormaPago and CondicionesDePago values.
                AddToList(comprobante.NoCertificado);
                // Unlike FormaPago, this test uses IsNullOrWhiteSpace, so a value made only of
                // spaces is dropped, and a kept value is trimmed before it is added. The same N, T
                // and P exclusions apply here.
                if (!String.IsNullOrWhiteSpace(comprobante.CondicionesDePago) && String.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    AddToList(comprobante.CondicionesDePago.Trim());
                }
                //nueva implementacion 3.3
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    // When a payment complement is attached, SubTotal skips the configured
                    // decimals and uses the type's default ToString, so its text follows however
                    // the value itself is stored rather than formato; commas are still removed.
                    AddToList(comprobante.SubTotal.ToString().Replace(",", ""));
                }
                else
                {
                    // Normal path: SubTotal with the currency decimals, e.g. 1500 with N2 gives
                    // 1500.00.
                    AddToList(comprobante.SubTotal.ToString(formato).Replace(",", ""));
                }                
                // Descuento is added only when strictly positive, so a zero discount produces no
                // field at all instead of 0.00.
                if (comprobante.Descuento > 0)
                {                    
                    AddToList(comprobante.Descuento.ToString(formato).Replace(",", ""));
                }
                // Moneda is trimmed and always written; Trim is called on it directly, so it must
                // be non-null.
                AddToList(comprobante.Moneda.Trim());
                // The exchange rate is written only when positive and the currency is not exactly
                // "XXX"; this comparison is case-sensitive and uses the untrimmed Moneda.
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    string valorConvertido;
                    // A rate of exactly 1 is rendered with N0 and so becomes 1; any other rate
                    // gets six decimals, e.g. 17.25 becomes 17.250000.
                    if (comprobante.TipoCambio == 1)
                    {
                        valorConvertido = comprobante.TipoCambio.ToString("N0");
                        AddToList(valorConvertido);
                    }
                    else
                    {
                        valorConvertido = comprobante.TipoCambio.ToString("N6");
                        AddToList(valorConvertido);
                    }


                }
                //nueva implementacion 3.3
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    // Total follows the same split as SubTotal: the default ToString when a
                    // payment complement is attached, formato otherwise, so both figures are
                    // rendered the same way within one voucher.
                    AddToList(comprobante.Total.ToString().Replace(",", ""));
                }
                else
                {
                    AddToList(comprobante.Total.ToString(formato).Replace(",", ""));
                }
                //Poner tipo de comprobante aqui si existe, indispensable
                AddToList(comprobante.TipoDeComprobante);
                //"Se agrego" "Nueva implementacion 3.3"
                AddToList(comprobante.ExportacionSAT);
                // MetodoPago is excluded only for types T and P; unlike FormaPago and
                // CondicionesDePago, a payroll voucher of type N still writes it when present.
                if (!String.IsNullOrEmpty(comprobante.MetodoPago) && String.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    AddToList(comprobante.MetodoPago);
                }
                // LugarExpedicion is unconditional and closes the block of voucher-level
                // attributes before the optional Confirmacion.
                AddToList(comprobante.LugarExpedicion);
                // Only null is tested, so an empty Confirmacion is still passed to AddToList.
                if (comprobante.Confirmacion != null)
                {
                    AddToList(comprobante.Confirmacion);
                }
                // Periodicidad, Meses and Anio form one group: all three are written, in that
                // order, only when none of them is null or blank; if any one is missing, none of
                // them appear.
                if (!String.IsNullOrWhiteSpace(comprobante.PeriodicidadSAT) && !String.IsNullOrWhiteSpace(comprobante.MesesSAT) && !String.IsNullOrWhiteSpace(comprobante.AnioSAT))
                {
                    AddToList(comprobante.PeriodicidadSAT);
                    AddToList(comprobante.MesesSAT);
                    AddToList(comprobante.AnioSAT);
                }
                // Related documents write the relation type first and then one UUID per entry, in
                // list order; a null or empty list leaves only TipoRelacion.
                if (comprobante.CfdiRelacionados != null)
                {
                    AddToList(comprobante.CfdiRelacionados.TipoRelacion);
                    if (comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                    {
                        foreach (CFDLib.Entities.Cfd40.CfdiRelacionado cfdreRelacionado in comprobante.CfdiRelacionados.CfdiRelacionado)
                        {
                            AddToList(cfdreRelacionado.UUID);
                        }
                    }
                }
                // Issuer Rfc, Nombre and RegimenFiscal are written unconditionally, in that order.
                AddToList(comprobante.Emisor.Rfc);
                AddToList(comprobante.Emisor.Nombre);
                AddToList(comprobante.Emisor.RegimenFiscal);
                // FacAtrAdquirente is added when non-null and the voucher type is not N. ToUpper
                // is called on TipoDeComprobante here, so a null type would throw at this point.
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N") && comprobante.Emisor.FacAtrAdquirente != null)
                {
                    AddToList(comprobante.Emisor.FacAtrAdquirente);
                }

                // Receptor Rfc, Nombre and DomicilioFiscalReceptor are unconditional and come
                // before the optional foreign-residence fields.
                AddToList(comprobante.Receptor.Rfc);
                AddToList(comprobante.Receptor.Nombre);
                //Se agrego
                AddToList(comprobante.Receptor.DomicilioFiscalReceptor);

                // ResidenciaFiscal and NumRegIdTrib follow the same rule as FacAtrAdquirente: they
                // must be non-null and the voucher type must not be N.
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N") && comprobante.Receptor.ResidenciaFiscal != null)
                {
                    AddToList(comprobante.Receptor.ResidenciaFiscal);
                }
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N") && comprobante.Receptor.NumRegIdTrib != null)
                {
                    AddToList(comprobante.Receptor.NumRegIdTrib);
                }
                // RegimenFiscalReceptor and UsoCFDI close the receiver group; both are
                // unconditional.
                AddToList(comprobante.Receptor.RegimenFiscalReceptor);
                AddToList(comprobante.Receptor.UsoCFDI);
                //Obtiene la cantidad de decimales a usar por parte de los conceptos            
                String formatoConc = string.Format("N{0}", configuracion.CantidadDecimalesEnCFD);

                // Becomes true only inside the non-T branch of the concept loop, when some concept
                // carries at least one transfer or withholding; it is read once after the loop, to
                // decide whether the voucher-level tax block is written.
                Boolean conImpuestos = false;
                // Each concept adds its values in a fixed order: product key, identifier,
                // quantity, unit key, unit, description, unit value, amount, discount,
                // ObjetoImpuesto, taxes, third-party data, customs numbers, property account and
                // parts. Conceptos and its Concepto list are iterated directly, so both must be
                // non-null.
                foreach (Concepto conceptos in comprobante.Conceptos.Concepto)
                {
                    // ClaveProdServ is unconditional; NoIdentificacion below is added only when
                    // non-null and the voucher type is not N.
                    AddToList(conceptos.ClaveProdServ);
                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N") && conceptos.NoIdentificacion != null)
                    { AddToList(conceptos.NoIdentificacion); }
                    //nueva implementacion 3.3
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        // With a payment or payroll complement attached, the quantity uses the
                        // default ToString and no comma removal; otherwise formatoConc applies, so
                        // with N2 a quantity of 3 becomes 3.00.
                        AddToList(conceptos.Cantidad.ToString());
                    }
                    else
                    {
                        AddToList(conceptos.Cantidad.ToString(formatoConc).Replace(",", ""));
                    }

                    // ClaveUnidad is unconditional, while the free-text Unidad that follows is
                    // skipped for type N or when null.
                    AddToList(conceptos.ClaveUnidad);


                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N") && conceptos.Unidad != null)
                    {
                        AddToList(conceptos.Unidad);
                    }

                    // Descripcion is written unconditionally for every concept.
                    AddToList(conceptos.Descripcion);
                    //nueva implementacion 3.3
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        // ValorUnitario switches on the same payment-or-payroll test as Cantidad,
                        // so the two are always rendered the same way.
                        AddToList(conceptos.ValorUnitario.ToString().Replace(",", ""));
                    }
                    else
                    {
                        AddToList(conceptos.ValorUnitario.ToString(formatoConc).Replace(",", ""));
                    }
                    // Importe switches only on the payment complement, so a payroll voucher
                    // formats Importe with formatoConc even though its Cantidad and ValorUnitario
                    // used the default form.
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        AddToList(conceptos.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        AddToList(conceptos.Importe.ToString(formatoConc).Replace(",", ""));
                    }
                    // The concept discount is written only when positive, with formatoConc; a zero
                    // discount adds nothing.
                    if (conceptos.Descuento > 0)
                    {
                        AddToList(conceptos.Descuento.ToString(formatoConc).Replace(",", ""));
                    }
                    //Se agregó
                    AddToList(conceptos.ObjetoImpuesto);

                    // Concept-level taxes are skipped entirely for type T, which also keeps
                    // conImpuestos false for such vouchers.
                    if (String.Compare(comprobante.TipoDeComprobante, "T", true) != 0)
                    {
                        if (conceptos.Impuestos != null)
                        {

                            // A concept counts as taxed when it has at least one transfer or one
                            // withholding; that sets conImpuestos and opens the detail below. When
                            // Traslados or Retenciones is non-null, its inner list is read
                            // directly, so it must be non-null too.
                            if ((conceptos.Impuestos.Traslados != null && conceptos.Impuestos.Traslados.Traslado.Count > 0) || (conceptos.Impuestos.Retenciones != null && conceptos.Impuestos.Retenciones.Retencion.Count > 0))
                            {
                                conImpuestos = true;
                                if (conceptos.Impuestos.Traslados != null)
                                {
                                    // Transfer detail order: Base only when positive, then
                                    // Impuesto and TipoFactor, then the conditional rate and
                                    // amount.
                                    foreach (Traslado traslados in conceptos.Impuestos.Traslados.Traslado)
                                    {
                                        //Se agregó
                                        if (traslados.Base > 0)
                                        {
                                            AddToList(traslados.Base.ToString(formatoConc).Replace(",", ""));
                                        }

                                        AddToList(traslados.Impuesto);
                                        AddToList(traslados.TipoFactor);
                                        //Se agregó
                                        if (traslados.TasaOCuota > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0))
                                        {
                                            AddToList(traslados.TasaOCuota.ToString("N6").Replace(",", ""));
                                        }
                                        // Importe follows the same idea: positive, or a zero-rate
                                        // Tasa line whose amount is also zero, which then renders
                                        // as 0.00 under N2.
                                        if (traslados.Importe > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0 && traslados.Importe == 0))
                                        {
                                            AddToList(traslados.Importe.ToString(formatoConc).Replace(",", ""));
                                        }
                                    }
                                }
                                // Concept withholdings write all five values, Base, Impuesto,
                                // TipoFactor, a six-decimal rate and Importe, without any zero
                                // tests.
                                if (conceptos.Impuestos.Retenciones != null)
                                {
                                    foreach (Retencion retenciones in conceptos.Impuestos.Retenciones.Retencion)
                                    {
                                        AddToList(retenciones.Base.ToString(formatoConc).Replace(",", ""));
                                        AddToList(retenciones.Impuesto);
                                        AddToList(retenciones.TipoFactor);
                                        AddToList(retenciones.TasaOCuota.ToString("N6").Replace(",", ""));
                                        AddToList(retenciones.Importe.ToString(formatoConc).Replace(",", ""));
                                    }
                                }
                            }
                        }
                    }

                    #region Complemento de pago a terceros en concepto
                    // Third-party values come right after the concept's taxes and before its
                    // customs numbers. Each string is written only when non-empty, so absent
                    // values leave no gap between neighbours.
                    if (conceptos.ComplementoConcepto != null && conceptos.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros Terceros = conceptos.ComplementoConcepto.PorCuentadeTerceros;
                        if (!string.IsNullOrEmpty(Terceros.Version))
                        {
                            AddToList(Terceros.Version);
                        }
                        if (!string.IsNullOrEmpty(Terceros.RFC))
                        {
                            AddToList(Terceros.RFC);
                        }
                        if (!string.IsNullOrEmpty(Terceros.Nombre))
                        {
                            AddToList(Terceros.Nombre);
                        }

                        // Address values are written in a fixed order, street through postal code,
                        // each skipped when null or empty.
                        if (Terceros.InformacionFiscalTercero != null)
                        {
                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Calle))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Calle);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.NoExterior))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.NoExterior);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.NoInterior))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.NoInterior);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Colonia))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Colonia);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Localidad))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Localidad);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Referencia))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Referencia);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Municipio))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Municipio);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Estado))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Estado);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.Pais))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.Pais);
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionFiscalTercero.CodigoPostal))
                            {
                                AddToList(Terceros.InformacionFiscalTercero.CodigoPostal);
                            }
                        }

                        if (Terceros.InformacionAduanera != null)
                        {
                            if (!string.IsNullOrEmpty(Terceros.InformacionAduanera.Numero))
                            {
                                AddToList(Terceros.InformacionAduanera.Numero);
                            }

                            // DateTime.MinValue stands for an unset date; any other date is
                            // written as yyyy-MM-dd with no time part.
                            if (Terceros.InformacionAduanera.Fecha != DateTime.MinValue)
                            {
                                AddToList(Terceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                            }

                            if (!string.IsNullOrEmpty(Terceros.InformacionAduanera.Aduana))
                            {
                                AddToList(Terceros.InformacionAduanera.Aduana);
                            }
                        }

                        // Only the customs data of each third-party part is written here, in part
                        // order; a part without InformacionAduanera adds nothing.
                        if (Terceros.Parte != null && Terceros.Parte.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte parteTerceros in Terceros.Parte)
                            {
                                if (parteTerceros.InformacionAduanera != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera informacionaduanera in parteTerceros.InformacionAduanera)
                                    {
                                        if (!string.IsNullOrEmpty(informacionaduanera.Numero))
                                        {
                                            AddToList(informacionaduanera.Numero);
                                        }

                                        if (informacionaduanera.Fecha != DateTime.MinValue)
                                        {
                                            AddToList(informacionaduanera.Fecha.ToString("yyyy-MM-dd"));
                                        }

                                        if (!string.IsNullOrEmpty(informacionaduanera.Aduana))
                                        {
                                            AddToList(informacionaduanera.Aduana);
                                        }
                                    }
                                }
                            }
                        }

                        // Only the account number is written, and only when it is non-empty.
                        if (Terceros.CuentaPredial != null)
                        {
                            if (!string.IsNullOrEmpty(Terceros.CuentaPredial.Numero))
                            {
                                AddToList(Terceros.CuentaPredial.Numero);
                            }
                        }

                        if (Terceros.Impuestos != null)
                        {
                            if (Terceros.Impuestos.Retenciones != null)
                            {
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retencionesTerceros
                                    in Terceros.Impuestos.Retenciones)
                                {
                                    // The withheld tax is written as the name of the
                                    // enumImpuestoRetencion member that matches the stored value.
                                    // Enum.GetName returns null for a value with no named member,
                                    // and that null is then passed to AddToList.
                                    AddToList(Enum.GetName(typeof(enumImpuestoRetencion), retencionesTerceros.Impuesto));

                                    // Third-party withholdings carry only the tax name and the
                                    // amount, with no base, factor or rate.
                                    AddToList(retencionesTerceros.Importe.ToString(formatoConc).Replace(",", ""));
                                }
                            }

                            if (Terceros.Impuestos.Traslados != null)
                            {
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado trasladoTerceros
                                    in Terceros.Impuestos.Traslados)
                                {
                                    if (!string.IsNullOrEmpty(trasladoTerceros.Impuesto))
                                    {
                                        AddToList(trasladoTerceros.Impuesto);
                                    }
                                    // The third-party rate uses formatoConc rather than the fixed
                                    // six decimals of the main tax nodes, so with N2 a rate of
                                    // 0.16 stays 0.16.
                                    if (trasladoTerceros.Tasa > 0)
                                    {
                                        AddToList(trasladoTerceros.Tasa.ToString(formatoConc).Replace(",", ""));
                                    }
                                    if (trasladoTerceros.Importe > 0)
                                    {
                                        AddToList(trasladoTerceros.Importe.ToString(formatoConc).Replace(",", ""));
                                    }
                                }
                            }
                        }
                    }
                    #endregion

                    // Each pedimento number has every pair of adjacent spaces replaced by one, in
                    // a single left-to-right pass: a run of three spaces becomes two, and a run of
                    // four also becomes two.
                    if (conceptos.InformacionAduanera != null && conceptos.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduanera informacionAduaneras in conceptos.InformacionAduanera)
                        {
                            AddToList(informacionAduaneras.NumeroPedimento.Replace("  ", " "));
                        }
                    }
                    // Only a null CuentaPredial is tested; its Numero is passed on as it is.
                    if (conceptos.CuentaPredial != null)
                    {
                        AddToList(conceptos.CuentaPredial.Numero);
                    }
                    // Each part writes ClaveProdServ, an optional NoIdentificacion, Cantidad, an
                    // optional Unidad, Descripcion, positive ValorUnitario and Importe, and then
                    // its own pedimento numbers.
                    if (conceptos.Parte != null && conceptos.Parte.Count > 0)
                    {
                        foreach (Parte parte in conceptos.Parte)
                        {
                            AddToList(parte.ClaveProdServ);
                            if (parte.NoIdentificacion != null) { AddToList(parte.NoIdentificacion); }
                            // A part's quantity always uses six decimals, with the group separator
                            // removed as in the XML.
                            AddToList(parte.Cantidad.ToString("N6").Replace(",", ""));
                            if (parte.Unidad != null) { AddToList(parte.Unidad); }
                            AddToList(parte.Descripcion);
                            // Zero part amounts are dropped rather than written as 0.00, both for
                            // ValorUnitario and for Importe.
                            if (parte.ValorUnitario > 0) { AddToList(parte.ValorUnitario.ToString(formatoConc).Replace(",", "")); }
                            if (parte.Importe > 0) { AddToList(parte.Importe.ToString(formatoConc).Replace(",", "")); }

                            // Part pedimento numbers get the same double-space replacement as the
                            // concept's own numbers.
                            if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                            {
                                foreach (InformacionAduanera informacionAduaneras in parte.InformacionAduanera)
                                {
                                    AddToList(informacionAduaneras.NumeroPedimento.Replace("  ", " "));
                                }
                            }
                        }
                    }
                }

                //Se Agregó
                if (String.Compare(comprobante.TipoDeComprobante, "T", true) != 0 || !conImpuestos)
                {
                    // Voucher-level taxes use formato, the currency decimals, instead of
                    // formatoConc. The block runs only when at least one withholding or transfer
                    // exists, and writes withholdings, the withheld total, the transfers and then
                    // the transferred total.
                    if (comprobante.Impuestos != null)
                    {
                        //impuestos
                        if ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))
                        {
                            if (comprobante.Impuestos.Retenciones != null)
                            {
                                // Voucher-level withholdings write only Impuesto and Importe, with
                                // no Base, unlike the concept-level ones.
                                foreach (Retencion retenciones in comprobante.Impuestos.Retenciones.Retencion)
                                {
                                    AddToList(retenciones.Impuesto);
                                    AddToList(retenciones.Importe.ToString(formato).Replace(",", ""));
                                }
                            }
                            // The withheld total is written only when positive, and it follows the
                            // individual withholdings.
                            if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                            {
                                AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(formato).Replace(",", ""));
                            }
                            if (comprobante.Impuestos.Traslados != null)
                            {
                                // Each voucher-level transfer writes Base unconditionally, then
                                // Impuesto and TipoFactor, then the rate under the same zero-rate
                                // Tasa rule used for concepts.
                                foreach (Traslado traslados in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    //Se Agregó
                                    AddToList(traslados.Base.ToString(formato).Replace(",", ""));
                                    AddToList(traslados.Impuesto);
                                    AddToList(traslados.TipoFactor);
                                    if (traslados.TasaOCuota > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0))
                                    {
                                        AddToList(traslados.TasaOCuota.ToString("N6").Replace(",", ""));
                                    }
                                    if (traslados.TasaOCuota > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0 && traslados.Importe == 0))
                                    {
                                        AddToList(traslados.Importe.ToString(formato).Replace(",", ""));
                                    }
                                }
                            }
                            // Decides whether TotalImpuestosTraslados is written: it is left out
                            // only when every transfer is exempt.
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                // The loop stops at the first non-exempt entry with Facturando
                                // true; it ends false only if every entry is "Exento". For
                                // example, Exento then Tasa gives true, and a single Exento gives
                                // false. Count is above zero here, so the loop runs at least once.
                                bool Facturando = true;
                                foreach (Traslado traslados in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    // The comparison is exact and case-sensitive, so only the
                                    // string "Exento" counts as exempt.
                                    if (traslados.TipoFactor == "Exento")
                                    {
                                        Facturando = false;
                                    }
                                    else
                                    {
                                        Facturando = true;
                                        break;
                                    }
                                }
                                if (Facturando == true)
                                {
                                    // Example: TotalImpuestosTraslados of 160 with N2 is written
                                    // as 160.00.
                                    AddToList(comprobante.Impuestos.TotalImpuestosTraslados.ToString(formato).Replace(",", ""));
                                }
                            }
                        }
                    }
                }

                #region IMPUESTOS_LOCALES
                // Local taxes recompute both totals from the entries first, store them on the
                // comprobante, then write the version, the two totals and the entries. The caller
                // therefore sees the recomputed totals afterward.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    //Calcular total de retención y traslado
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0;
                    // Only entries with a non-empty name and a positive Importe are summed; e.g.
                    // withholdings of 10 and 0 give a total of 10.
                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                    {
                        foreach (RetencionLocalEntity retencionLocal in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                        {
                            if (!string.IsNullOrEmpty(retencionLocal.ImpLocRetenido) && retencionLocal.Importe > 0)
                            {
                                comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones += retencionLocal.Importe;
                            }

                        }
                    }
                    // Reset to 0 before summing, so any value stored earlier on the object is
                    // discarded rather than added to.
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0;
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                    {
                        foreach (TrasladoLocalEntity trasladoLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                        {
                            // Same filter as for withholdings: an entry needs a non-empty name and
                            // a positive Importe to count.
                            if (!string.IsNullOrEmpty(trasladoLocal.ImpLocTrasladado) && trasladoLocal.Importe > 0)
                            {
                                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados += trasladoLocal.Importe;
                            }

                        }
                    }

                    // Both totals were set to 0 just above, so neither is null at this point;
                    // Version and both totals are therefore written whenever this complement
                    // exists.
                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                    {
                        AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                    }

                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                    {
                        // Local totals and entry values use a fixed N2, independent of the
                        // configuration; e.g. 12.5 becomes 12.50.
                        AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));
                    }

                    if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                    {
                        AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));
                    }

                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                    {

                        // Entries are written under the same filter used for the totals, so the
                        // lines listed are exactly the ones that were summed into the total.
                        foreach (RetencionLocalEntity retencionLocal in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                        {
                            if (!string.IsNullOrEmpty(retencionLocal.ImpLocRetenido) && retencionLocal.Importe > 0)
                            {                                
                                    AddToList(retencionLocal.ImpLocRetenido);
                                    // The local rate is also rendered with a fixed two decimals,
                                    // unlike the six-decimal rates used elsewhere.
                                    AddToList(retencionLocal.TasadeRetencion.ToString("N2").Replace(",", ""));
                                    AddToList(retencionLocal.Importe.ToString("N2").Replace(",", ""));
                                
                            }

                        }
                    }

                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                    {

                        foreach (TrasladoLocalEntity trasladoLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                        {
                            // Each kept transfer writes its name, its rate and its amount, in that
                            // order.
                            if (!string.IsNullOrEmpty(trasladoLocal.ImpLocTrasladado) && trasladoLocal.Importe > 0)
                            {                                
                                    AddToList(trasladoLocal.ImpLocTrasladado);
                                    AddToList(trasladoLocal.TasadeTraslado.ToString("N2").Replace(",", ""));
                                    AddToList(trasladoLocal.Importe.ToString("N2").Replace(",", ""));
                                
                            }

                        }
                    }

                }
                #endregion

                #region ComplementoDetallista
                // The retail block is written only when amountTotalAmount is non-zero;
                // referenceDate and both amounts are then unconditional, while the other strings
                // are skipped when empty.
                if (comprobante.ComplementoDetallista != null && comprobante.ComplementoDetallista.amountTotalAmount != 0 && comprobante.ComplementoDetallista.amountTotalAmount != 0)
                {
                    CFDLib.Entities.Cfd40.ComplementoDetallista Detallista = comprobante.ComplementoDetallista;

                    if (!string.IsNullOrEmpty(Detallista.documentStructureVersion))
                    {
                        AddToList(Detallista.documentStructureVersion);
                    }

                    if (!string.IsNullOrEmpty(Detallista.referenceIdentification))
                    {
                        AddToList(Detallista.referenceIdentification);
                    }

                    // referenceDate is rendered as yyyy-MM-dd and written even if it is
                    // DateTime.MinValue.
                    AddToList(Detallista.referenceDate.ToString("yyyy-MM-dd"));

                    if (!string.IsNullOrEmpty(Detallista.glnBuyer))
                    {
                        AddToList(Detallista.glnBuyer);
                    }

                    if (!string.IsNullOrEmpty(Detallista.glnOfSeller))
                    {
                        AddToList(Detallista.glnOfSeller);
                    }

                    if (!string.IsNullOrEmpty(Detallista.alternatePartyIdentification))
                    {
                        AddToList(Detallista.alternatePartyIdentification);
                    }

                    // The total amount uses formatoConc, e.g. 250 with N2 becomes 250.00.
                    AddToList(Detallista.amountTotalAmount.ToString(formatoConc).Replace(",", ""));

                    if (!string.IsNullOrEmpty(Detallista.specialServicesTypeOfTotalAllowanceCharge))
                    {
                        AddToList(Detallista.specialServicesTypeOfTotalAllowanceCharge);
                    }

                    // The allowance or charge amount is always written in this block, even when
                    // zero.
                    AddToList(Detallista.amountOfTotalAllowanceCharge.ToString(formatoConc).Replace(",", ""));
                }
                #endregion

                #region Complemento de pagos
                // Payments require a non-empty Pagos list. The block writes the version, then the
                // totals, then each payment with its related documents and its own taxes.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Version);
                    }
                    // Set when any transfer in any payment's tax list has TipoFactor "tasa" in any
                    // case and a zero rate; it forces TotalTrasladosImpuestoIVA0 to be written
                    // even when that total is zero.
                    bool retenido = false;
                    if (comprobante.Complemento.RecepcionPagos.Pagos != null)
                    {
                        foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                        {
                            if (pago.Impuestos != null)
                            {
                                foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos impuesto in pago.Impuestos)
                                {
                                    if (impuesto != null)
                                    {
                                        if (impuesto.Traslados != null && impuesto.Traslados.Count > 0)
                                        {
                                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslado in impuesto.Traslados)
                                            {
                                                if (traslado.TipoFactor.ToLower() == "tasa" && traslado.TasaOCuota == 0)
                                                {
                                                    retenido = true;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // Each payment total is written only when positive, with formatoConc and
                    // trimmed. Totales is read directly, so it must be non-null. The order is
                    // withheld IVA, ISR and IEPS, then base and tax at 16, 8 and 0 percent, then
                    // the exempt base and MontoTotalPagos.
                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS.ToString(formatoConc).Replace(",", "").Trim());
                    }
                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16 > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16 > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8 > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8 > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8.ToString(formatoConc).Replace(",", "").Trim());
                    }
                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0 > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    // The single | evaluates both operands and gives the same outcome as ||.
                    // Example: a zero-rate Tasa transfer present with a zero total and N2 writes
                    // 0.00 here.
                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0 > 0 | retenido)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento.ToString(formatoConc).Replace(",", "").Trim());
                    }

                    if (comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos > 0)
                    {
                        AddToList(comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos.ToString(formatoConc).Replace(",", "").Trim());
                    }


                    // Per-payment order: date, form, currency, exchange rate, amount, operation
                    // number, ordering and beneficiary account data, chain and seal values, then
                    // the related documents, then the payment's own taxes.
                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                    {
                        // FechaPago is a string and is written as stored, with no date
                        // reformatting.
                        if (!string.IsNullOrEmpty(pago.FechaPago))
                        {
                            AddToList(pago.FechaPago);
                        }
                        if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                        {
                            AddToList(pago.FormaDePagoP);
                        }
                        if (!string.IsNullOrEmpty(pago.MonedaP))
                        {
                            AddToList(pago.MonedaP);
                        }
                        // The exchange rate arrives as text: "1" and "1.000000" collapse to 1, and
                        // anything else is parsed with Convert.ToDecimal under the current culture
                        // and rewritten with six decimals, so "1.0" becomes 1.000000. Text that
                        // does not parse throws FormatException, which the catch rethrows.
                        if (!string.IsNullOrEmpty(pago.TipoCambioP))
                        {
                            if (pago.TipoCambioP == "1.000000" || pago.TipoCambioP == "1")
                            {
                                AddToList("1");
                            }
                            else
                            {
                                AddToList(Convert.ToDecimal(pago.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                            }
                        }
                        if (!string.IsNullOrEmpty(pago.Monto))
                        {
                            // Monto is parsed and reformatted rather than copied, so "100.5" with
                            // N2 becomes 100.50.
                            AddToList(Convert.ToDecimal(pago.Monto).ToString(formatoConc).Replace(",", "").Trim());
                        }
                        if (!string.IsNullOrEmpty(pago.NumOperacion))
                        {
                            AddToList(pago.NumOperacion);
                        }

                        // Ordering and beneficiary account fields are each skipped when empty, so
                        // their presence alone decides how many values a payment contributes.
                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                        {
                            AddToList(pago.RfcEmisorCtaOrd);
                        }
                        if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                        {
                            AddToList(pago.NomBancoOrdExt);
                        }
                        if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                        {
                            AddToList(pago.CtaOrdenante);
                        }
                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                        {
                            AddToList(pago.RfcEmisorCtaBen);
                        }
                        if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                        {
                            AddToList(pago.CtaBeneficiario);
                        }
                        if (!string.IsNullOrEmpty(pago.TipoCadPago))
                        {
                            AddToList(pago.TipoCadPago);
                        }
                        if (!string.IsNullOrEmpty(pago.CertPago))
                        {
                            AddToList(pago.CertPago);
                        }
                        if (!string.IsNullOrEmpty(pago.CadPago))
                        {
                            AddToList(pago.CadPago);
                        }
                        if (!string.IsNullOrEmpty(pago.SelloPago))
                        {
                            AddToList(pago.SelloPago);
                        }

                        // Documents are written in list order; each string is skipped when empty,
                        // and amounts are parsed and reformatted like Monto.
                        if (pago.Documentos != null)
                        {
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado docto in pago.Documentos)
                            {
                                if (!string.IsNullOrEmpty(docto.IdDocumento))
                                {
                                    AddToList(docto.IdDocumento);
                                }
                                if (!string.IsNullOrEmpty(docto.Serie))
                                {
                                    AddToList(docto.Serie);
                                }
                                if (!string.IsNullOrEmpty(docto.Folio))
                                {
                                    AddToList(docto.Folio);
                                }
                                if (!string.IsNullOrEmpty(docto.MonedaDR))
                                {
                                    AddToList(docto.MonedaDR);
                                }
                                // TipoCambioDR follows the same rule as TipoCambioP: 1 for "1" or
                                // "1.000000", six decimals otherwise.
                                if (!string.IsNullOrEmpty(docto.TipoCambioDR))
                                {
                                    if (docto.TipoCambioDR == "1.000000" || docto.TipoCambioDR == "1")
                                    {
                                        AddToList("1");
                                    }
                                    else
                                    {
                                        AddToList(Convert.ToDecimal(docto.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                    }
                                }
                                if (!string.IsNullOrEmpty(docto.NumParcialidad))
                                {
                                    AddToList(docto.NumParcialidad);
                                }
                                // Balance before, paid amount and remaining balance are parsed
                                // from text with Convert.ToDecimal, so any of them that is not a
                                // number stops the whole build.
                                if (!string.IsNullOrEmpty(docto.ImpSaldoAnt))
                                {
                                    AddToList(Convert.ToDecimal(docto.ImpSaldoAnt).ToString(formatoConc).Replace(",", "").Trim());
                                }
                                if (!string.IsNullOrEmpty(docto.ImpPagado))
                                {
                                    AddToList(Convert.ToDecimal(docto.ImpPagado).ToString(formatoConc).Replace(",", "").Trim());
                                }
                                if (!string.IsNullOrEmpty(docto.ImpSaldoInsoluto))
                                {
                                    AddToList(Convert.ToDecimal(docto.ImpSaldoInsoluto).ToString(formatoConc).Replace(",", "").Trim());
                                }
                                // ObjetoImpDR is written whenever present, but its tax detail
                                // follows only when the value is exactly "02" and ImpuestosDR
                                // exists.
                                if (!string.IsNullOrEmpty(docto.ObjetoImpDR))
                                {
                                    AddToList(docto.ObjetoImpDR);
                                    if (docto.ObjetoImpDR == "02" && docto.ImpuestosDR != null)
                                    {
                                        if (docto.ImpuestosDR.Retenciones != null)
                                        {
                                            // Document-level withholdings write Base with
                                            // formatoConc, Impuesto, TipoFactor, a six-decimal
                                            // rate and Importe.
                                            foreach (Retencion retenciones in docto.ImpuestosDR.Retenciones.Retencion)
                                            {
                                                AddToList(retenciones.Base.ToString(formatoConc).Replace(",", "").Trim());
                                                AddToList(retenciones.Impuesto);
                                                AddToList(retenciones.TipoFactor);
                                                AddToList(retenciones.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                AddToList(retenciones.Importe.ToString(formatoConc).Replace(",", "").Trim());
                                            }
                                        }

                                        if (docto.ImpuestosDR.Traslados != null)
                                        {
                                            foreach (Traslado traslados in docto.ImpuestosDR.Traslados.Traslado)
                                            {
                                                // Document-level transfers render Base and Importe
                                                // with a fixed six decimals rather than formatoConc,
                                                // e.g. 100 becomes 100.000000, while the
                                                // withholdings above use formatoConc.
                                                AddToList(traslados.Base.ToString("N6").Replace(",", "").Trim());
                                                AddToList(traslados.Impuesto);
                                                AddToList(traslados.TipoFactor);

                                                // The rate and the amount use the same zero-rate
                                                // Tasa rule as the concept transfers.
                                                if (traslados.TasaOCuota > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0))
                                                {
                                                    AddToList(traslados.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                }
                                                if (traslados.Importe > 0 || (traslados.TipoFactor.ToLower() == "tasa" && traslados.TasaOCuota == 0 && traslados.Importe == 0))
                                                {
                                                    AddToList(traslados.Importe.ToString("N6").Replace(",", "").Trim());
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Payment-level taxes come after all of that payment's documents.
                        // Withholdings give Impuesto and Importe; transfers give Base, Impuesto,
                        // TipoFactor and the conditional rate and amount, with six decimals.
                        if (pago.Impuestos != null)
                        {
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos impuesto in pago.Impuestos)
                            {
                                if (impuesto != null)
                                {
                                    if (impuesto.Retenciones != null)
                                    {
                                        foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retencion in impuesto.Retenciones)
                                        {
                                            AddToList(retencion.Impuesto);
                                            AddToList(retencion.Importe.ToString(formatoConc).Replace(",", "").Trim());
                                        }
                                    }
                                    if (impuesto.Traslados != null)
                                    {
                                        foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslado in impuesto.Traslados)
                                        {
                                            AddToList(traslado.Base.ToString("N6").Replace(",", "").Trim());
                                            AddToList(traslado.Impuesto);
                                            AddToList(traslado.TipoFactor);
                                            if (traslado.TasaOCuota > 0 || (traslado.TipoFactor.ToLower() == "tasa" && traslado.TasaOCuota == 0))
                                            {
                                                AddToList(traslado.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                            }

                                            if (traslado.Importe > 0 || (traslado.TipoFactor.ToLower() == "tasa" && traslado.TasaOCuota == 0 && traslado.Importe == 0))
                                            {
                                                AddToList(traslado.Importe.ToString("N6").Replace(",", "").Trim());
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion

                #region ComercioExterior
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null)
                {
                    // Matches runs of two or more spaces. Address and name values are trimmed,
                    // then each run becomes one space, so "  Calle   Uno " becomes "Calle Uno".
                    // Postal codes and identifiers skip this step.
                    RegexOptions options = RegexOptions.None;
                    Regex regex = new Regex("[ ]{2,}", options);

                    // Each foreign-trade entry writes its header values, the issuer, an optional
                    // owner, the receiver, the recipient and then the goods, in that order.
                    foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity cce in comprobante.Complemento.ComercioExterior)
                    {
                        if (!string.IsNullOrEmpty(cce.Version))
                        {
                            AddToList(cce.Version);
                        }
                        if (!string.IsNullOrEmpty(cce.MotivoTraslado))
                        {
                            AddToList(cce.MotivoTraslado);
                        }
                        if (!string.IsNullOrEmpty(cce.ClaveDePedimento))
                        {
                            AddToList(cce.ClaveDePedimento);
                        }

                        // CertificadoOrigen is tested for null and then written with its default
                        // ToString.
                        if (cce.CertificadoOrigen != null)
                        {
                            AddToList(cce.CertificadoOrigen.ToString());
                        }
                        if (!string.IsNullOrEmpty(cce.NumCertificadoOrigen))
                        {
                            AddToList(cce.NumCertificadoOrigen);
                        }
                        if (!string.IsNullOrEmpty(cce.NumeroExportadorConfiable))
                        {
                            AddToList(cce.NumeroExportadorConfiable);
                        }
                        if (!string.IsNullOrEmpty(cce.Incoterm))
                        {
                            AddToList(cce.Incoterm);
                        }
                        if (!string.IsNullOrEmpty(cce.Observaciones))
                        {
                            AddToList(cce.Observaciones);
                        }
                        // TipoCambioUSD is written with its default ToString only when non-zero;
                        // TotalUSD below always uses N2.
                        if (cce.TipoCambioUSD != 0)
                        {
                            AddToList(cce.TipoCambioUSD.ToString());
                        }

                        AddToList(cce.TotalUSD.ToString("N2").Replace(",", "").Trim());

                        // cce.Emisor and its Domicilio are read directly, so both must exist
                        // whenever this complement is present.
                        if (!string.IsNullOrEmpty(cce.Emisor.Curp))
                        {
                            AddToList(cce.Emisor.Curp);
                        }

                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Calle))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Calle.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.NumeroExterior))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.NumeroExterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.NumeroInterior))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.NumeroInterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Colonia))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Colonia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Localidad))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Localidad.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Referencia))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Referencia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Municipio))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Municipio.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Estado))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Estado.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Pais))
                        {
                            AddToList(regex.Replace(cce.Emisor.Domicilio.Pais.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.CodigoPostal))
                        {
                            AddToList(cce.Emisor.Domicilio.CodigoPostal);
                        }

                        // The owner's tax ID and residence are written only when Propietario
                        // exists and its tax ID is non-empty.
                        if (cce.Propietario != null)
                        {
                            if (cce.Propietario.PropietarioNumRegIdTrib != "")
                            {
                                if (!string.IsNullOrEmpty(cce.Propietario.PropietarioNumRegIdTrib))
                                {
                                    AddToList(cce.Propietario.PropietarioNumRegIdTrib);
                                }
                                if (!string.IsNullOrEmpty(cce.Propietario.ResidenciaFiscal))
                                {
                                    AddToList(cce.Propietario.ResidenciaFiscal);
                                }
                            }
                        }

                        // cce.Receptor and its Domicilio must be non-null; the receiver's tax ID
                        // comes before the address.
                        if (!string.IsNullOrEmpty(cce.Receptor.NumRegIdTrib))
                        {
                            AddToList(cce.Receptor.NumRegIdTrib);
                        }

                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Calle))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Calle.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.NumeroExterior))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.NumeroExterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.NumeroInterior))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.NumeroInterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Colonia))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Colonia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Localidad))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Localidad.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Referencia))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Referencia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Municipio))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Municipio.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Estado))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Estado.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Pais))
                        {
                            AddToList(regex.Replace(cce.Receptor.Domicilio.Pais.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.CodigoPostal))
                        {
                            AddToList(cce.Receptor.Domicilio.CodigoPostal);
                        }

                        //Destinatario
                        if (!string.IsNullOrEmpty(cce.Destinatario.NumRegIdTrib))
                        {
                            // cce.Destinatario and its Domicilio must also be non-null. Unlike the
                            // issuer and receiver, the recipient's name is included, with the same
                            // space normalization.
                            AddToList(cce.Destinatario.NumRegIdTrib);
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Nombre))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Nombre.Trim(), " "));
                        }

                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Calle))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Calle.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroExterior))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroInterior))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Colonia))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Colonia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Localidad))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Localidad.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Referencia))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Referencia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Municipio))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Municipio.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Estado))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Estado.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Pais))
                        {
                            AddToList(regex.Replace(cce.Destinatario.Domicilio.Pais.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.CodigoPostal))
                        {
                            AddToList(cce.Destinatario.Domicilio.CodigoPostal);
                        }

                        // Each good writes its identifier and tariff code, the customs quantity
                        // and unit value only when non-zero, ValorDolares with N2 always, then
                        // each specific description. Mercancias must be non-null.
                        foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia mercancia in cce.Mercancias)
                        {
                            if (!string.IsNullOrEmpty(mercancia.NoIdentificacion))
                            {
                                AddToList(mercancia.NoIdentificacion);
                            }
                            if (!string.IsNullOrEmpty(mercancia.FraccionArancelaria))
                            {
                                AddToList(mercancia.FraccionArancelaria);
                            }
                            if (mercancia.CantidadAduana != 0)
                            {
                                // CantidadAduana uses the default ToString with commas removed,
                                // and ValorUnitarioAduana below uses the default ToString alone.
                                AddToList(mercancia.CantidadAduana.ToString().Replace(",", "").Trim());
                            }
                            if (!string.IsNullOrEmpty(mercancia.UnidadAduana))
                            {
                                AddToList(mercancia.UnidadAduana);
                            }
                            if (mercancia.ValorUnitarioAduana != 0)
                            {
                                AddToList(mercancia.ValorUnitarioAduana.ToString());
                            }
                            AddToList(mercancia.ValorDolares.ToString("N2").Replace(",", "").Trim());

                            // DescripcionesEspecificas is iterated directly, so every good needs a
                            // non-null list, even an empty one.
                            foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica descripcionesEspecificas in mercancia.DescripcionesEspecificas)
                            {
                                if (!string.IsNullOrEmpty(descripcionesEspecificas.Marca))
                                {
                                    AddToList(descripcionesEspecificas.Marca);
                                }
                                if (!string.IsNullOrEmpty(descripcionesEspecificas.Modelo))
                                {
                                    AddToList(descripcionesEspecificas.Modelo);
                                }

                                if (!string.IsNullOrEmpty(descripcionesEspecificas.SubModelo))
                                {
                                    AddToList(descripcionesEspecificas.SubModelo);
                                }
                                if (!string.IsNullOrEmpty(descripcionesEspecificas.NumeroSerie))
                                {
                                    AddToList(descripcionesEspecificas.NumeroSerie);
                                }
                            }
                        }
                    }
                }
                #endregion

                #region INE
                // Each INE entry writes its header values, then, per entity, its key and scope
                // followed by each non-zero accounting ID.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity ine in comprobante.Complemento.INEConstruccion)
                    {
                        if (!string.IsNullOrEmpty(ine.Version))
                        {
                            AddToList(ine.Version);
                        }
                        if (!string.IsNullOrEmpty(ine.TipoProceso))
                        {
                            AddToList(ine.TipoProceso);
                        }
                        if (!string.IsNullOrEmpty(ine.TipoComite))
                        {
                            AddToList(ine.TipoComite);
                        }
                        // Zero counts as absent for accounting IDs, so a value of 0 is never
                        // written.
                        if (ine.IdContabilidad != 0)
                        {
                            AddToList(ine.IdContabilidad.ToString());
                        }

                        // Entidad and each entity's Contabilidad lists are iterated directly, so
                        // they must be non-null.
                        foreach (CFDLib.Entities.INEConstruccion.CLS_Entidad entidad in ine.Entidad)
                        {
                            if (!string.IsNullOrEmpty(entidad.ClaveEntidad))
                            {
                                AddToList(entidad.ClaveEntidad);
                            }
                            if (!string.IsNullOrEmpty(entidad.Ambito))
                            {
                                AddToList(entidad.Ambito);
                            }

                            foreach (CFDLib.Entities.INEConstruccion.CLS_Contabilidad contabilidad in entidad.Contabilidad)
                            {
                                if (contabilidad.IdContabilidad != 0)
                                {
                                    AddToList(contabilidad.IdContabilidad.ToString());
                                }
                            }
                        }
                    }
                }
                #endregion

                #region CartaPorte

                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte31 != null)
                {
                    // Gets the same arguments as this method; because it runs mid-sequence,
                    // anything it appends to _fields lands between the INE values and the payroll
                    // values.
                    GeneraCadena_CartaPorte31(comprobante, configuracion);
                }
                #endregion

                #region NominaComplemento
                //Si está el complemento de nómina así que generamos su cadena
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    //Se recorren todas las nóminas y se agregan a la lista para que las procese.
                    foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity nomina in comprobante.Complemento.NominaEntity12)
                    {

                        // Each payroll node starts with Version, TipoNomina, the three dates as
                        // yyyy-MM-dd and NumDiasPagados with three decimals, so 15 days becomes
                        // 15.000.
                        AddToList(nomina.Version);
                        AddToList(nomina.TipoNomina);
                        AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));

                        // Total perceptions and deductions are written only when non-zero, with
                        // formatoConc.
                        if (nomina.TotalPercepciones != 0)
                        {
                            AddToList(nomina.TotalPercepciones.ToString(formatoConc).Replace(",", ""));
                        }
                        if (nomina.TotalDeducciones != 0)
                        {
                            AddToList(nomina.TotalDeducciones.ToString(formatoConc).Replace(",", ""));
                        }

                        // TotalOtrosPagos is written when non-zero. A zero total is written in
                        // only one case, exactly one other-payment of type "002", which with N2
                        // gives 0.00. With no other-payments the total is skipped.
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                        {
                            if (nomina.TotalOtrosPagos != 0)
                            {
                                AddToList(nomina.TotalOtrosPagos.ToString(formatoConc).Replace(",", ""));
                            }

                            else if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == 0)
                            {
                                AddToList(nomina.TotalOtrosPagos.ToString(formatoConc).Replace(",", ""));
                            }
                        }

                        // nomina.Emisor is read directly and must be non-null; its three string
                        // values are each skipped when empty.
                        if (!string.IsNullOrEmpty(nomina.Emisor.Curp))
                        {
                            AddToList(nomina.Emisor.Curp);
                        }
                        if (!string.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                        {
                            AddToList(nomina.Emisor.RegistroPatronal);
                        }
                        if (!string.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                        {
                            AddToList(nomina.Emisor.RfcPatronOrigen);
                        }
                        // When EntidadSNCF exists, OrigenRecurso is optional but
                        // MontoRecursoPropio is always written, even at zero.
                        if (nomina.Emisor.EntidadSNCF != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Emisor.EntidadSNCF.OrigenRecurso))
                            {
                                AddToList(nomina.Emisor.EntidadSNCF.OrigenRecurso);
                            }

                            AddToList(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(formatoConc).Replace(",", ""));
                        }

                        // Receptor values follow a fixed order, from Curp through the
                        // subcontracting pairs; most strings are skipped when empty.
                        if (nomina.Receptor != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Receptor.Curp))
                            {
                                AddToList(nomina.Receptor.Curp);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                            {
                                AddToList(nomina.Receptor.NumSeguridadSocial);
                            }
                            // DateTime.MinValue marks an unset start date and leaves the field
                            // out.
                            if (nomina.Receptor.FechaInicioRelLaboral != DateTime.MinValue)
                            {
                                AddToList(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.Antigüedad))
                            {
                                AddToList(nomina.Receptor.Antigüedad.ToString());
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoContrato))
                            {
                                AddToList(nomina.Receptor.TipoContrato);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                            {
                                AddToList(nomina.Receptor.Sindicalizado.ToString());
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                            {
                                AddToList(nomina.Receptor.TipoJornada);
                            }

                            // TipoRegimen is written unconditionally with its default ToString.
                            AddToList(nomina.Receptor.TipoRegimen.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.NumEmpleado))
                            {
                                AddToList(nomina.Receptor.NumEmpleado);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.Departamento))
                            {
                                AddToList(nomina.Receptor.Departamento);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.Puesto))
                            {
                                AddToList(nomina.Receptor.Puesto);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                            {
                                AddToList(nomina.Receptor.RiesgoPuesto.ToString());
                            }

                            if (!string.IsNullOrEmpty(nomina.Receptor.PeriodicidadPago))
                            {
                                AddToList(nomina.Receptor.PeriodicidadPago);
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.Banco))
                            {
                                AddToList(nomina.Receptor.Banco.ToString());
                            }
                            if (!string.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                            {
                                AddToList(nomina.Receptor.CuentaBancaria.ToString());
                            }

                            // The two salary figures are written only when non-zero, with
                            // formatoConc.
                            if (nomina.Receptor.SalarioBaseCotApor != 0)
                            {
                                AddToList(nomina.Receptor.SalarioBaseCotApor.ToString(formatoConc).Replace(",", ""));
                            }
                            if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                            {
                                AddToList(nomina.Receptor.SalarioDiarioIntegrado.ToString(formatoConc).Replace(",", ""));
                            }

                            // ClaveEntFed is unconditional and comes after the salaries, before
                            // any subcontracting entries.
                            AddToList(nomina.Receptor.ClaveEntFed.ToString());

                            // Each subcontracting entry writes its RFC and its time percentage
                            // with formatoConc.
                            if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity subcontratacion in nomina.Receptor.SubContrataciones)
                                {
                                    AddToList(subcontratacion.RfcLabora.ToString());
                                    AddToList(subcontratacion.PorcentajeTiempo.ToString(formatoConc).Replace(",", ""));
                                }
                            }
                        }

                        // The three subtotals are skipped when zero, but TotalGravado and
                        // TotalExento are always written once Percepciones exists, even when zero.
                        if (nomina.Percepciones != null)
                        {
                            if (nomina.Percepciones.TotalSueldos != 0)
                            {
                                AddToList(nomina.Percepciones.TotalSueldos.ToString(formatoConc).Replace(",", ""));
                            }
                            if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                            {
                                AddToList(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(formatoConc).Replace(",", ""));
                            }
                            if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                            {
                                AddToList(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(formatoConc).Replace(",", ""));
                            }

                            AddToList(nomina.Percepciones.TotalGravado.ToString(formatoConc).Replace(",", ""));
                            AddToList(nomina.Percepciones.TotalExento.ToString(formatoConc).Replace(",", ""));

                            if (nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity percepcion in nomina.Percepciones.Percepciones)
                                {
                                    if (!string.IsNullOrEmpty(percepcion.TipoPercepcion))
                                    {
                                        AddToList(percepcion.TipoPercepcion);
                                    }
                                    if (!string.IsNullOrEmpty(percepcion.Clave))
                                    {
                                        AddToList(percepcion.Clave);
                                    }
                                    if (!string.IsNullOrEmpty(percepcion.Concepto))
                                    {
                                        AddToList(percepcion.Concepto);
                                    }

                                    // Both amounts of each perception are written even when zero,
                                    // so every perception adds at least two values.
                                    AddToList(percepcion.ImporteGravado.ToString(formatoConc).Replace(",", ""));
                                    AddToList(percepcion.ImporteExento.ToString(formatoConc).Replace(",", ""));

                                    if (percepcion.AccionesOTitulos != null)
                                    {
                                        AddToList(percepcion.AccionesOTitulos.ValorMercado.ToString(formatoConc).Replace(",", ""));
                                        AddToList(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(formatoConc).Replace(",", ""));
                                    }
                                    // Overtime Dias and HorasExtra use the default ToString with
                                    // commas removed; only ImportePagado uses formatoConc.
                                    if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity horasEx in percepcion.HorasExtra)
                                        {
                                            AddToList(horasEx.Dias.ToString().Replace(",", ""));
                                            AddToList(horasEx.TipoHoras.ToString());
                                            AddToList(horasEx.HorasExtra.ToString().Replace(",", ""));
                                            AddToList(horasEx.ImportePagado.ToString(formatoConc).Replace(",", ""));
                                        }
                                    }
                                }
                            }
                            // Pension totals and daily amount are skipped when zero; both income
                            // figures are always written when this node exists.
                            if (nomina.Percepciones.JubilacionPensionRetiro != null)
                            {
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(formatoConc).Replace(",", ""));
                                }
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(formatoConc).Replace(",", ""));
                                }
                                if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(formatoConc).Replace(",", ""));
                                }

                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(formatoConc).Replace(",", ""));
                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(formatoConc).Replace(",", ""));
                            }
                            // Every severance value is written when the node exists, including
                            // NumAñosServicio with its default ToString.
                            if (nomina.Percepciones.SeparacionIndemnizacion != null)
                            {
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(formatoConc).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(formatoConc).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(formatoConc).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(formatoConc).Replace(",", ""));
                            }
                        }

                        // Deduction totals are skipped when zero; then each deduction writes its
                        // type, optional key and concept, and its amount.
                        if (nomina.Deducciones != null)
                        {
                            if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                            {
                                AddToList(nomina.Deducciones.TotalOtrasDeducciones.ToString(formatoConc).Replace(",", ""));
                            }
                            if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                            {
                                AddToList(nomina.Deducciones.TotalImpuestosRetenidos.ToString(formatoConc).Replace(",", ""));
                            }
                            if (nomina.Deducciones.Deducciones != null)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity deduccion in nomina.Deducciones.Deducciones)
                                {
                                    // TipoDeduccion is written unconditionally with its default
                                    // ToString.
                                    AddToList(deduccion.TipoDeduccion.ToString());
                                    if (!string.IsNullOrEmpty(deduccion.Clave))
                                    {
                                        AddToList(deduccion.Clave);
                                    }
                                    if (!string.IsNullOrEmpty(deduccion.Concepto))
                                    {
                                        AddToList(deduccion.Concepto);
                                    }

                                    AddToList(deduccion.Importe.ToString(formatoConc).Replace(",", ""));
                                }
                            }
                        }

                        // Each other-payment writes its type, key, concept and amount
                        // unconditionally, then the employment subsidy value and the
                        // balance-compensation values when their objects exist.
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity otrosPagos in nomina.OtrosPagos)
                            {
                                AddToList(otrosPagos.TipoOtroPago);
                                AddToList(otrosPagos.Clave);
                                AddToList(otrosPagos.Concepto);
                                AddToList(otrosPagos.Importe.ToString(formatoConc).Replace(",", ""));
                                if (otrosPagos.SubsidioAlEmpleo != null)
                                {
                                    AddToList(otrosPagos.SubsidioAlEmpleo.SubsidioCausado.ToString(formatoConc).Replace(",", ""));
                                }
                                if (otrosPagos.CompensacionSaldosAFavor != null)
                                {
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.SaldoAFavor.ToString(formatoConc).Replace(",", ""));
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.RemanenteSalFav.ToString(formatoConc).Replace(",", ""));
                                }
                            }
                        }

                        // Each incapacity writes days and type with the default ToString, then the
                        // amount with formatoConc.
                        if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity incapacidad in nomina.Incapacidades)
                            {
                                AddToList(incapacidad.DiasIncapacidad.ToString().Replace(",", ""));
                                AddToList(incapacidad.TipoIncapacidad.ToString());
                                AddToList(incapacidad.ImporteMonetario.ToString(formatoConc).Replace(",", ""));
                            }
                        }
                    }
                }
                #endregion

                //Si el complemento notario esta lleno construimos la cadena              
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    // Apart from Version, notary values are passed to AddToList without emptiness
                    // tests; each group is skipped only when its object is null, so how null or
                    // empty values appear is up to AddToList.
                    CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity notario = comprobante.Complemento.NotariosPublicos;

                    if (!string.IsNullOrEmpty(notario.Version))
                    {
                        AddToList(notario.Version);
                    }

                    if (notario.DescInmuebles != null)
                    {
                        // Every property writes the same eleven values, type through postal code,
                        // in a fixed order.
                        foreach (CFDLib.Entities.NotariosPublicosEntity.DescInmueble inmuebles in notario.DescInmuebles)
                        {
                            AddToList(inmuebles.TipoInmueble);
                            AddToList(inmuebles.Calle);
                            AddToList(inmuebles.NoExterior);
                            AddToList(inmuebles.NoInterior);
                            AddToList(inmuebles.Colonia);
                            AddToList(inmuebles.Localidad);
                            AddToList(inmuebles.Referencia);
                            AddToList(inmuebles.Municipio);
                            AddToList(inmuebles.Estado);
                            AddToList(inmuebles.Pais);
                            AddToList(inmuebles.CodigoPostal);
                        }
                    }
                    if (notario.DatosOeracion != null)
                    {
                        // The instrument number goes through Convert.ToString, the date is
                        // yyyy-MM-dd, and the three amounts use formatoConc.
                        AddToList(Convert.ToString(notario.DatosOeracion.NumInstrumentoNotarial));
                        AddToList(notario.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        AddToList(notario.DatosOeracion.MontoOperacion.ToString(formatoConc).Replace(",", ""));
                        AddToList(notario.DatosOeracion.Subtotal.ToString(formatoConc).Replace(",", ""));
                        AddToList(notario.DatosOeracion.IVA.ToString(formatoConc).Replace(",", ""));
                    }
                    if (notario.DatosNotario != null)
                    {
                        AddToList(notario.DatosNotario.CURP);
                        AddToList(Convert.ToString(notario.DatosNotario.NumNotaria));
                        AddToList(notario.DatosNotario.EntidadFederativa);
                        AddToList(notario.DatosNotario.Adscripcion);
                    }
                    if (notario.DatosEnajenante != null)
                    {
                        // Seller data writes the co-ownership flag first, then the single seller
                        // if present, then each of several sellers with a formatoConc percentage.
                        AddToList(notario.DatosEnajenante.CoproSocConyugalE);
                        if (notario.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            AddToList(notario.DatosEnajenante.DatosUnEnajenante.Nombre);
                            AddToList(notario.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            AddToList(notario.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            AddToList(notario.DatosEnajenante.DatosUnEnajenante.RFC);
                            AddToList(notario.DatosEnajenante.DatosUnEnajenante.CURP);
                        }
                        if (notario.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach (CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC enajenante in notario.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                AddToList(enajenante.Nombre);
                                AddToList(enajenante.ApellidoPaterno);
                                AddToList(enajenante.ApellidoMaterno);
                                AddToList(enajenante.RFC);
                                AddToList(enajenante.CURP);
                                AddToList(enajenante.Porcentaje.ToString(formatoConc).Replace(",", ""));
                            }
                        }
                    }
                    if (notario.DatosAdquiriente != null)
                    {
                        // Buyer data mirrors the seller layout: the flag, the single buyer, then
                        // each listed buyer with a percentage.
                        AddToList(notario.DatosAdquiriente.CoproSocConyugalE);
                        if (notario.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            AddToList(notario.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            AddToList(notario.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            AddToList(notario.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            AddToList(notario.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            AddToList(notario.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }
                        if (notario.DatosAdquiriente.DatosAdquirientesCopSC != null)
                        {
                            foreach (CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC adquiriente in notario.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                AddToList(adquiriente.Nombre);
                                AddToList(adquiriente.ApellidoPaterno);
                                AddToList(adquiriente.ApellidoMaterno);
                                AddToList(adquiriente.RFC);
                                AddToList(adquiriente.CURP);
                                AddToList(adquiriente.Porcentaje.ToString(formatoConc).Replace(",", ""));
                            }
                        }
                    }
                }
                #region Servicios parciales de construccion
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    // Each partial-services entry writes its version and permit number, then the
                    // property address fields; Inmueble is read directly and must be non-null.
                    foreach (CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity serviciosParciales in comprobante.Complemento.ServiciosParciales)
                    {
                        if (!string.IsNullOrEmpty(serviciosParciales.Version))
                        {
                            AddToList(serviciosParciales.Version);
                        }
                        if (!string.IsNullOrEmpty(serviciosParciales.NumPerLicoAut))
                        {
                            AddToList(serviciosParciales.NumPerLicoAut);
                        }
                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Calle))
                        {
                            AddToList(serviciosParciales.Inmueble.Calle);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.NoExterior))
                        {
                            AddToList(serviciosParciales.Inmueble.NoExterior);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.NoInterior))
                        {
                            AddToList(serviciosParciales.Inmueble.NoInterior);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Colonia))
                        {
                            AddToList(serviciosParciales.Inmueble.Colonia);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Localidad))
                        {
                            AddToList(serviciosParciales.Inmueble.Localidad);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Referencia))
                        {
                            AddToList(serviciosParciales.Inmueble.Referencia);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Municipio))
                        {
                            AddToList(serviciosParciales.Inmueble.Municipio);
                        }

                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Estado))
                        {
                            AddToList(serviciosParciales.Inmueble.Estado);
                        }
                        if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.CodigoPostal))
                        {
                            AddToList(serviciosParciales.Inmueble.CodigoPostal);
                        }
                    }
                }
                #endregion

                #region VehiculoUsado
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    // The used-vehicle block writes the version, both amounts always, the optional
                    // descriptive strings, Valor always, then the customs group.
                    CFDLib.Entities.Complementos.VehiculoUsadoEntity vehiculoUsado = comprobante.Complemento.VehiculoUsado;
                    if (!string.IsNullOrEmpty(vehiculoUsado.Version))
                    {
                        AddToList(vehiculoUsado.Version);
                    }
                    // Acquisition and sale amounts use formatoConc and are written even when zero.
                    AddToList(vehiculoUsado.MontoAdquisicion.ToString(formatoConc).Replace(",", ""));
                    AddToList(vehiculoUsado.MontoEnajenacion.ToString(formatoConc).Replace(",", ""));
                    if (!string.IsNullOrEmpty(vehiculoUsado.ClaveVehicular))
                    {
                        AddToList(vehiculoUsado.ClaveVehicular);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.Marca))
                    {
                        AddToList(vehiculoUsado.Marca);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.Tipo))
                    {
                        AddToList(vehiculoUsado.Tipo);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.Modelo))
                    {
                        AddToList(vehiculoUsado.Modelo);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.NumeroMotor))
                    {
                        AddToList(vehiculoUsado.NumeroMotor);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.NumeroSerie))
                    {
                        AddToList(vehiculoUsado.NumeroSerie);
                    }
                    if (!string.IsNullOrEmpty(vehiculoUsado.NIV))
                    {
                        AddToList(vehiculoUsado.NIV);
                    }

                    AddToList(vehiculoUsado.Valor.ToString(formatoConc).Replace(",", ""));

                    // The customs group depends on AduanaNumero: when it is empty, neither the
                    // date nor the customs office is written, even if they are set.
                    if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
                    {
                        if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
                        {
                            AddToList(vehiculoUsado.AduanaNumero);
                        }
                        // AduanaFecha is written as yyyy-MM-dd whenever the group is entered,
                        // without a MinValue test.
                        AddToList(vehiculoUsado.AduanaFecha.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(vehiculoUsado.Aduana))
                        {
                            AddToList(vehiculoUsado.Aduana);
                        }
                    }
                }
                #endregion

                #region Leyendas fiscales
                // Legends are written only when the list has entries; the version comes first,
                // trimmed, then each legend's values in order.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null
                    && comprobante.Complemento.LeyendasFiscales.Leyendas != null
                    && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {

                    if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                    {
                        AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                    }
                    foreach (CFDLib.Entities.Complementos.CLS_Leyenda leyendas in comprobante.Complemento.LeyendasFiscales.Leyendas)
                    {
                        // Each legend value is tested for null before Trim and skipped when blank,
                        // and a kept value is written trimmed.
                        if (leyendas.disposicionFiscal != null && !string.IsNullOrEmpty(leyendas.disposicionFiscal.Trim()))
                        {
                            AddToList(leyendas.disposicionFiscal.Trim());
                        }

                        if (leyendas.norma != null && !string.IsNullOrEmpty(leyendas.norma.Trim()))
                        {
                            AddToList(leyendas.norma.Trim());
                        }

                        if (leyendas.textoLeyenda != null && !string.IsNullOrEmpty(leyendas.textoLeyenda.Trim()))
                        {
                            AddToList(leyendas.textoLeyenda.Trim());
                        }

                    }
                }
                #endregion

                // Joins the values with single pipes and wraps them in double pipes, so the values
                // 4.0, A and 100 give ||4.0|A|100||.
                cadena = "||" + string.Join("|", _fields.ToArray()) + "||";
            }
            catch (Exception ex)
            {
                // Any failure in the blocks above propagates to the caller; no fallback string is
                // produced.
                throw ex;
            }
            // Reached only when the try block completed, so cadena is always assigned here.
            return cadena;
        }
    }
}
