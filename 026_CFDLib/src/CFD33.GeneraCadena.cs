/*
 * Flattens a Comprobante object, with its concepts, taxes and any attached complements, into one
 * text chain whose fields are separated by "|" and framed by "||" at both ends. GeneraCadena is
 * the single entry point: it resets the instance list _fields, pushes each value through AddToList
 * in a fixed sequence (header, issuer, receiver, concepts, taxes, then each complement block in
 * turn, with a call to GeneraCadena_CartaPorte20 part-way through) and finally joins the list. The
 * order of the AddToList calls is the output format, so moving, adding or skipping a call changes
 * the chain. Most numbers go through .NET "N" format strings and then have their commas stripped,
 * and many optional values are added only when non-null, non-empty or non-zero. The method also
 * writes the recomputed local tax totals back into the comprobante it receives.
 */
using System;
using System.Collections.Generic;

namespace CFDLib {
    public partial class CFD33 {
        /// <summary>
        /// CantidadDecimales sets the decimal places used for most money amounts through the format
        /// string built below. Rates and quantities use fixed patterns instead (N6, N3, N2).
        /// configuracion is not read here; it is only passed on to GeneraCadena_CartaPorte20. The
        /// comprobante is not treated as read-only: its Complemento.ImpuestosLocales totals are
        /// overwritten when that complement is present.
        /// </summary>
        public string GeneraCadena(Entities.Cfd33.Comprobante comprobante, short CantidadDecimales, Entities.ConfiguracionEntity configuracion) {
            // Stays empty until the final join succeeds. Because the catch block rethrows, a
            // caller either gets the complete chain or an exception, never a partial string.
            string result = string.Empty;
            try {
                // Builds a standard numeric format such as "N2" when CantidadDecimales is 2. With
                // a culture that groups thousands with commas, 1234.5 formats as "1,234.50". That
                // is why nearly every use below is followed by Replace(",", ""), which turns it
                // into "1234.50".
                string format = "N" + CantidadDecimales.ToString();
                // Each call starts from a fresh list held on the instance, and AddToList fills
                // that list. Because the list lives on the object rather than in a local, one call
                // must finish before another starts on the same CFD33 instance, or the fields of
                // both would mix.
                this._fields = new List<string>();

                // The version is always the first field. Everything after it follows the fixed
                // order of the calls below, and that order is what consumers of the chain depend
                // on.
                this.AddToList(comprobante.Version);
                // Serie and Folio are optional and are skipped entirely when null, so they produce
                // no empty slot. Folio goes through ToString, so it does not have to be a string.
                if (comprobante.Serie != null)
                    this.AddToList(comprobante.Serie);
                if (comprobante.Folio != null)
                    this.AddToList(comprobante.Folio.ToString());
                // The "s" standard pattern renders the date in sortable form, for example
                // 2021-03-05T14:07:09. The two Replace calls then swap any space for "T" and any
                // slash for "-".
                this.AddToList(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-'));

                // FormaPago is emitted only when it has text and TipoDeComprobante is neither "T"
                // nor "P". The comparison ignores case, so "t" and "p" are excluded too.
                if (!string.IsNullOrEmpty(comprobante.FormaPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                        this.AddToList(comprobante.FormaPago);

                // NoCertificado is added with no null or empty check, whatever its value.
                this.AddToList(comprobante.NoCertificado);

                // CondicionesDePago must contain a non-blank character and the type must be none
                // of "T", "P" or "N", compared without case. The value is trimmed, so "  30 dias "
                // becomes "30 dias".
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago)) {
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                        this.AddToList(comprobante.CondicionesDePago.Trim());
                }

                // When a RecepcionPagos complement exists, SubTotal is written with its default
                // ToString and no fixed decimal count. Otherwise it uses the CantidadDecimales
                // format. The same split is repeated for Total and for the concept Importe below.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null) {
                    this.AddToList(comprobante.SubTotal.ToString().Replace(",", ""));
                }
                else {
                    this.AddToList(comprobante.SubTotal.ToString(format).Replace(",", ""));
                }

                // Descuento is emitted only when strictly positive. A zero or negative discount
                // leaves no field at all.
                if (comprobante.Descuento > 0)
                    this.AddToList(comprobante.Descuento.ToString(format).Replace(",", ""));

                // Moneda is always emitted, trimmed. Because Trim is called on it directly, Moneda
                // must not be null here.
                this.AddToList(comprobante.Moneda.Trim());

                // TipoCambio is added only when positive and Moneda is not "XXX". The "XXX" test
                // compares the stored value, not the trimmed one. A rate of exactly 1 prints as
                // "1" through "N0"; any other rate uses six decimals, so 19.8765 becomes
                // "19.876500".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                    this.AddToList((comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0") : comprobante.TipoCambio.ToString("N6")));

                // Same split as SubTotal: default ToString when a RecepcionPagos complement
                // exists, otherwise the CantidadDecimales format with commas stripped.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null) {
                    this.AddToList(comprobante.Total.ToString().Replace(",", ""));
                }
                else {
                    this.AddToList(comprobante.Total.ToString(format).Replace(",", ""));
                }

                // TipoDeComprobante is always written. The same value drives the "T", "P" and "N"
                // exclusions above and below.
                this.AddToList(comprobante.TipoDeComprobante);

                // MetodoPago follows the same rule as FormaPago: it needs text, and the type must
                // not be "T" or "P" in any letter case.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                        this.AddToList(comprobante.MetodoPago);

                // LugarExpedicion is unconditional. Confirmacion that follows appears only when it
                // is non-null.
                this.AddToList(comprobante.LugarExpedicion);
                if (comprobante.Confirmacion != null)
                    this.AddToList(comprobante.Confirmacion);
                // When related documents are present, their relation type comes first and then one
                // UUID per related document in list order. A null or empty UUID list still leaves
                // the TipoRelacion field.
                if (comprobante.CfdiRelacionados != null) {
                    this.AddToList(comprobante.CfdiRelacionados.TipoRelacion);
                    if (comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0) {
                        foreach (Entities.Cfd33.CfdiRelacionado cr in comprobante.CfdiRelacionados.CfdiRelacionado)
                            this.AddToList(cr.UUID);
                    }
                }
                // Emisor is dereferenced without a check, so it must be non-null. Rfc and
                // RegimenFiscal are always written, and Nombre only when non-null.
                this.AddToList(comprobante.Emisor.Rfc);
                if (comprobante.Emisor.Nombre != null)
                    this.AddToList(comprobante.Emisor.Nombre);
                this.AddToList(comprobante.Emisor.RegimenFiscal);

                // Receptor must also be non-null. Rfc and UsoCFDI are always written. Nombre,
                // ResidenciaFiscal and NumRegIdTrib each appear only when non-null.
                this.AddToList(comprobante.Receptor.Rfc);
                if (comprobante.Receptor.Nombre != null)
                    this.AddToList(comprobante.Receptor.Nombre);
                if (comprobante.Receptor.ResidenciaFiscal != null)
                    this.AddToList(comprobante.Receptor.ResidenciaFiscal);
                if (comprobante.Receptor.NumRegIdTrib != null)
                    this.AddToList(comprobante.Receptor.NumRegIdTrib);
                this.AddToList(comprobante.Receptor.UsoCFDI);

                //Concepto
                foreach (Entities.Cfd33.Concepto concepto in comprobante.Conceptos.Concepto) {
                    // Each concept contributes its fields in this order: product key, optional
                    // identifier, quantity, unit key, optional unit, description, unit value,
                    // amount, optional discount, then its taxes, customs numbers, property
                    // account, third-party data and parts. Conceptos and its Concepto list must be
                    // non-null for the loop to start.
                    this.AddToList(concepto.ClaveProdServ);
                    if (concepto.NoIdentificacion != null)
                        this.AddToList(concepto.NoIdentificacion);
                    // Quantity keeps its default ToString when the invoice carries a
                    // RecepcionPagos or NominaEntity12 complement. Otherwise it is forced to six
                    // decimals, so 2 becomes "2.000000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        this.AddToList(concepto.Cantidad.ToString());
                    else
                        this.AddToList(concepto.Cantidad.ToString("N6").Replace(",", ""));
                    // ClaveUnidad is always written; Unidad only when non-null.
                    this.AddToList(concepto.ClaveUnidad);
                    if (concepto.Unidad != null)
                        this.AddToList(concepto.Unidad);
                    this.AddToList(concepto.Descripcion);
                    // ValorUnitario follows the same split as Cantidad: default text with commas
                    // removed for payment or payroll invoices, six decimals otherwise. 150.5
                    // becomes "150.500000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        this.AddToList(concepto.ValorUnitario.ToString().Replace(",", ""));
                    else
                        this.AddToList(concepto.ValorUnitario.ToString("N6").Replace(",", ""));
                    // Unlike Cantidad and ValorUnitario, Importe keeps its default text only for
                    // RecepcionPagos. A payroll-only invoice still formats Importe with
                    // CantidadDecimales.
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null) {
                        this.AddToList(concepto.Importe.ToString().Replace(",", ""));
                    }
                    else
                        this.AddToList(concepto.Importe.ToString(format).Replace(",", ""));

                    // The concept discount uses the CantidadDecimales format and is skipped when
                    // zero or negative.
                    if (concepto.Descuento > 0)
                        this.AddToList(concepto.Descuento.ToString(format).Replace(",", ""));

                    // Invoices of type "T", compared without case, never emit concept-level taxes,
                    // even if the concept has them.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0) {
                        // Tax fields are written only when at least one of the transfer or
                        // retention lists has an item. Either list may then be empty; its loop
                        // simply adds nothing.
                        if (concepto.Impuestos != null && ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0))) {
                            if (concepto.Impuestos.Traslados != null) {
                                foreach (Entities.Cfd33.Traslado t in concepto.Impuestos.Traslados.Traslado) {
                                    // The transfer base is included only when positive. After it
                                    // come Impuesto and TipoFactor, which are always written.
                                    if (t.Base > 0)
                                        this.AddToList(t.Base.ToString(format).Replace(",", ""));
                                    this.AddToList(t.Impuesto);
                                    this.AddToList(t.TipoFactor);
                                    // The rate is written unless the factor is "Exento" and the
                                    // rate is not positive. For example, Tasa with 0.16 gives
                                    // "0.160000", while Exento with 0 gives nothing.
                                    if (t.TasaOCuota > 0 || t.TipoFactor != "Exento")
                                        this.AddToList(t.TasaOCuota.ToString("N6").Replace(",", ""));
                                    // The amount needs a non-"Exento" factor and either a positive
                                    // value or factor "Tasa". Tasa with amount 0 at two decimals
                                    // writes "0.00". Cuota with amount 0 writes nothing. Exento
                                    // never writes an amount.
                                    if ((t.Importe > 0 || t.TipoFactor == "Tasa") && t.TipoFactor != "Exento")
                                        this.AddToList(t.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                            if (concepto.Impuestos.Retenciones != null) {
                                foreach (Entities.Cfd33.Retencion r in concepto.Impuestos.Retenciones.Retencion) {
                                    // Each retention always contributes five fields in a fixed
                                    // order: base, tax, factor type, rate with six decimals, and
                                    // amount, with no zero checks.
                                    this.AddToList(r.Base.ToString(format).Replace(",", ""));
                                    this.AddToList(r.Impuesto);
                                    this.AddToList(r.TipoFactor);
                                    this.AddToList(r.TasaOCuota.ToString("N6").Replace(",", ""));
                                    this.AddToList(r.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                        }
                    }

                    // Each customs entry adds its pedimento number. The Replace is a single
                    // left-to-right pass, so each pair of spaces becomes one: two spaces become
                    // one, and four spaces become two.
                    if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0) {
                        foreach (Entities.Cfd33.InformacionAduanera ia in concepto.InformacionAduanera)
                            this.AddToList(ia.NumeroPedimento.Replace("  ", " "));
                    }
                    //Se agrega complemento de Cuenta predial
                    if (concepto.CuentaPredial != null)
                        this.AddToList(concepto.CuentaPredial.Numero);
                    //PT
                    if (concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null) {
                        // From here to the end of the block, every value from the third-party
                        // complement is added only when it is present: non-empty strings, a
                        // non-minimum date, or positive amounts. Missing data leaves no slot.
                        Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros porCuentadeTerceros = concepto.ComplementoConcepto.PorCuentadeTerceros;

                        // The order is version, RFC and name, then the fiscal address, customs,
                        // parts, property account and taxes.
                        if (!string.IsNullOrEmpty(porCuentadeTerceros.Version))
                            AddToList(porCuentadeTerceros.Version);
                        if (!string.IsNullOrEmpty(porCuentadeTerceros.RFC))
                            AddToList(porCuentadeTerceros.RFC);
                        if (!string.IsNullOrEmpty(porCuentadeTerceros.Nombre))
                            AddToList(porCuentadeTerceros.Nombre);
                        // Address parts go in street-to-postal-code order. Calle, exterior and
                        // interior number, colonia, locality, reference, municipio, state and
                        // country come before the postal code.
                        if (porCuentadeTerceros.InformacionFiscalTercero != null) {
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Calle))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Calle);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoExterior))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.NoExterior);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoInterior))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.NoInterior);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Colonia))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Colonia);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Localidad))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Localidad);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Referencia))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Referencia);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Municipio))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Municipio);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Estado))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Estado);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Pais))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.Pais);
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
                                AddToList(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
                        }
                        // A single customs record for the third party: number, date and customs
                        // office, each optional.
                        if (porCuentadeTerceros.InformacionAduanera != null) {
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Numero))
                                AddToList(porCuentadeTerceros.InformacionAduanera.Numero);
                            // DateTime.MinValue marks "no date". Any other date is written as
                            // yyyy-MM-dd, for example 2022-01-31.
                            if (porCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                AddToList(porCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Aduana))
                                AddToList(porCuentadeTerceros.InformacionAduanera.Aduana);
                        }
                        // From each third-party part only its customs records are emitted, with
                        // the same number, date and office rules as above. No other field of the
                        // part enters the chain.
                        if (porCuentadeTerceros.Parte != null && porCuentadeTerceros.Parte.Count > 0) {
                            foreach (Entities.Complementos.PagoTerceros.CLS_Parte parte in porCuentadeTerceros.Parte) {
                                if (parte.InformacionAduanera != null) {
                                    foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera ia in parte.InformacionAduanera) {
                                        if (!string.IsNullOrEmpty(ia.Numero))
                                            AddToList(ia.Numero);
                                        if (ia.Fecha != DateTime.MinValue)
                                            AddToList(ia.Fecha.ToString("yyyy-MM-dd"));
                                        if (!string.IsNullOrEmpty(ia.Aduana))
                                            AddToList(ia.Aduana);
                                    }
                                }
                            }
                        }
                        // The property account number appears only when the object exists and its
                        // Numero is non-empty.
                        if (porCuentadeTerceros.CuentaPredial != null) {
                            if (!string.IsNullOrEmpty(porCuentadeTerceros.CuentaPredial.Numero))
                                AddToList(porCuentadeTerceros.CuentaPredial.Numero);
                        }
                        if (porCuentadeTerceros.Impuestos != null) {
                            if (porCuentadeTerceros.Impuestos.Retenciones != null) {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Retencion ret in porCuentadeTerceros.Impuestos.Retenciones) {
                                    // Enum.GetName writes the name of the enumImpuestoRetencion
                                    // member matching ret.Impuesto, not its numeric value. The
                                    // amount that follows uses the CantidadDecimales format.
                                    AddToList(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), ret.Impuesto));
                                    AddToList(ret.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                            if (porCuentadeTerceros.Impuestos.Traslados != null) {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Traslado tra in porCuentadeTerceros.Impuestos.Traslados) {
                                    if (!string.IsNullOrEmpty(tra.Impuesto))
                                        AddToList(tra.Impuesto);
                                    // The third-party transfer rate uses the CantidadDecimales
                                    // format rather than N6. With two decimals, 0.16 prints as
                                    // "0.16". Rate and amount are each skipped when not positive.
                                    if (tra.Tasa > 0)
                                        AddToList(tra.Tasa.ToString(format).Replace(",", ""));
                                    if (tra.Importe > 0)
                                        AddToList(tra.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                        }
                        //Fin PT
                    }
                    // Each part of the concept writes its product key, optional identifier,
                    // quantity, optional unit, description, unit value and amount, followed by its
                    // customs numbers.
                    if (concepto.Parte != null && concepto.Parte.Count > 0) {
                        foreach (Entities.Cfd33.Parte pa in concepto.Parte) {
                            this.AddToList(pa.ClaveProdServ);
                            if (pa.NoIdentificacion != null)
                                this.AddToList(pa.NoIdentificacion);
                            // The part quantity is copied into a double and always printed with
                            // six decimals, regardless of any payment or payroll complement. 3
                            // becomes "3.000000".
                            double d = pa.Cantidad;
                            this.AddToList(d.ToString("N6").Replace(",", ""));
                            if (pa.Unidad != null)
                                this.AddToList(pa.Unidad);
                            this.AddToList(pa.Descripcion);
                            // Part unit value and amount use CantidadDecimales and are omitted
                            // when zero or negative, unlike the concept-level Importe, which is
                            // always written.
                            if (pa.ValorUnitario > 0)
                                this.AddToList(pa.ValorUnitario.ToString(format).Replace(",", ""));
                            if (pa.Importe > 0)
                                this.AddToList(pa.Importe.ToString(format).Replace(",", ""));

                            // Part customs numbers get the same single-pass double-space reduction
                            // as the concept-level ones.
                            if (pa.InformacionAduanera != null && pa.InformacionAduanera.Count > 0) {
                                foreach (Entities.Cfd33.InformacionAduanera ia in pa.InformacionAduanera)
                                    this.AddToList(ia.NumeroPedimento.Replace("  ", " "));
                            }
                        }
                    }
                }

                // Invoice-level taxes follow all concepts and, like the concept taxes, are skipped
                // entirely for type "T" without regard to case.
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0) {
                    // The block needs Impuestos plus at least one non-empty retention or transfer
                    // list. Both inner lists are checked for null here, so an empty list in either
                    // side is tolerated.
                    if (comprobante.Impuestos != null && ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))) {
                        if (comprobante.Impuestos.Retenciones != null) {
                            // Invoice-level retentions write only tax and amount, two fields each,
                            // with no base, factor or rate. Their total comes after all of them.
                            foreach (Entities.Cfd33.Retencion r in comprobante.Impuestos.Retenciones.Retencion) {
                                this.AddToList(r.Impuesto);
                                this.AddToList(r.Importe.ToString(format).Replace(",", ""));
                            }
                        }
                        // The retained total is emitted only when positive, so it is absent when
                        // all retentions add up to zero.
                        if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                            this.AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(format).Replace(",", ""));
                        if (comprobante.Impuestos.Traslados != null) {
                            // Each invoice-level transfer writes tax, factor type, an optional
                            // rate under the same Exento rule as the concepts, and an amount. The
                            // amount here is always written, including 0.
                            foreach (Entities.Cfd33.Traslado t in comprobante.Impuestos.Traslados.Traslado) {
                                this.AddToList(t.Impuesto);
                                this.AddToList(t.TipoFactor);
                                if (t.TasaOCuota > 0 || t.TipoFactor != "Exento")
                                    this.AddToList(t.TasaOCuota.ToString("N6").Replace(",", ""));
                                this.AddToList(t.Importe.ToString(format).Replace(",", ""));
                            }
                        }
                        // The transferred total follows the transfer entries whenever the transfer
                        // list has at least one item, even if the total is zero.
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            this.AddToList(comprobante.Impuestos.TotalImpuestosTraslados.ToString(format).Replace(",", ""));
                    }
                }

                #region ImpuestosLocales

                // This block recomputes the local tax totals and stores them in the comprobante
                // before emitting them. Whatever totals the caller had set are replaced.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null) {
                    // The retention total is reset and then rebuilt from entries that have a name
                    // and a positive amount. For example, 10.50 and 4.25 with names plus 3.00
                    // without a name give 14.75.
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0.0;
                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0) {
                        foreach (Entities.RetencionLocalEntity retencionesLocales in comprobante.Complemento.ImpuestosLocales.RetencionesLocales) {
                            if (!string.IsNullOrEmpty(retencionesLocales.ImpLocRetenido) && retencionesLocales.Importe > 0)
                                comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones + retencionesLocales.Importe;
                        }
                    }

                    // The transfer total is rebuilt the same way from named entries with positive
                    // amounts. Both totals end at 0.0 when nothing qualifies.
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0.0;
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0) {
                        foreach (Entities.TrasladoLocalEntity trasladosLocales in comprobante.Complemento.ImpuestosLocales.TrasladosLocales) {
                            if (!string.IsNullOrEmpty(trasladosLocales.ImpLocTrasladado) && trasladosLocales.Importe > 0)
                                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados + trasladosLocales.Importe;
                        }
                    }

                    // Both totals have just been assigned, so this test passes whenever
                    // ImpuestosLocales exists. Version and both totals are then emitted, as "0.00"
                    // when nothing qualified.
                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null) {
                        this.AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null) {
                            // Local tax totals always use two decimals ("N2"), independent of
                            // CantidadDecimales. 14.75 prints as "14.75".
                            this.AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null) {
                            this.AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));
                        }
                        // The entries are filtered with the same name and positive-amount test
                        // used for the totals, so the listed amounts add up to the emitted total.
                        // Each entry writes its name, rate and amount, all with two decimals.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0) {
                            foreach (Entities.RetencionLocalEntity retencionesLocales in comprobante.Complemento.ImpuestosLocales.RetencionesLocales) {
                                if (!string.IsNullOrEmpty(retencionesLocales.ImpLocRetenido) && retencionesLocales.Importe > 0) {
                                    AddToList(retencionesLocales.ImpLocRetenido);
                                    AddToList(retencionesLocales.TasadeRetencion.ToString("N2").Replace(",", ""));
                                    AddToList(retencionesLocales.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                        // Local transfers are emitted after all local retentions, with the same
                        // three fields and the same filter.
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0) {
                            foreach (Entities.TrasladoLocalEntity trasladosLocales in comprobante.Complemento.ImpuestosLocales.TrasladosLocales) {
                                if (!string.IsNullOrEmpty(trasladosLocales.ImpLocTrasladado) && trasladosLocales.Importe > 0) {
                                    AddToList(trasladosLocales.ImpLocTrasladado);
                                    AddToList(trasladosLocales.TasadeTraslado.ToString("N2").Replace(",", ""));
                                    AddToList(trasladosLocales.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                    }
                }
                #endregion

                #region DETALLISTA
                // The retail complement is read from comprobante.ComplementoDetallista, not from
                // Complemento, so it can appear even when Complemento is null.
                if (comprobante.ComplementoDetallista != null) {
                    // Only a non-zero amountTotalAmount lets the retail fields into the chain.
                    if (comprobante.ComplementoDetallista.amountTotalAmount != 0 && comprobante.ComplementoDetallista.amountTotalAmount != 0) {
                        Entities.Cfd33.ComplementoDetallista detallista = comprobante.ComplementoDetallista;

                        if (!string.IsNullOrEmpty(detallista.documentStructureVersion))
                            this.AddToList(detallista.documentStructureVersion);
                        if (!string.IsNullOrEmpty(detallista.referenceIdentification))
                            this.AddToList(detallista.referenceIdentification);

                        // referenceDate is always written as yyyy-MM-dd inside this block, even
                        // when no date was set.
                        this.AddToList(detallista.referenceDate.ToString("yyyy-MM-dd"));

                        if (!string.IsNullOrEmpty(detallista.glnBuyer))
                            this.AddToList(detallista.glnBuyer);

                        if (!string.IsNullOrEmpty(detallista.glnOfSeller))
                            this.AddToList(detallista.glnOfSeller);

                        if (!string.IsNullOrEmpty(detallista.alternatePartyIdentification))
                            this.AddToList(detallista.alternatePartyIdentification);

                        // The total amount and, further down, amountOfTotalAllowanceCharge are
                        // always written with the CantidadDecimales format. The optional strings
                        // around them appear only when non-empty.
                        this.AddToList(detallista.amountTotalAmount.ToString(format).Replace(",", ""));

                        if (!string.IsNullOrEmpty(detallista.specialServicesTypeOfTotalAllowanceCharge))
                            this.AddToList(detallista.specialServicesTypeOfTotalAllowanceCharge);

                        this.AddToList(detallista.amountOfTotalAllowanceCharge.ToString(format).Replace(",", ""));

                    }
                }
                #endregion

                #region COMPLEMENTOS AGREGADOS 2017-12-07
                #region PAGOS

                // Payment fields are written only when the payment complement has at least one
                // Pago. An empty list skips even the Version.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0) {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        this.AddToList(comprobante.Complemento.RecepcionPagos.Version);

                    // Each payment writes its scalar fields first, then its related documents,
                    // then its tax groups, and all of this comes before the next payment.
                    foreach (Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos) {
                        if (!string.IsNullOrEmpty(pago.FechaPago))
                            this.AddToList(pago.FechaPago);
                        if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                            this.AddToList(pago.FormaDePagoP);
                        if (!string.IsNullOrEmpty(pago.MonedaP))
                            this.AddToList(pago.MonedaP);
                        // Numeric payment fields are stored as strings. Convert.ToDecimal parses
                        // them with the current culture and throws FormatException on non-numeric
                        // text, which the catch block passes on. "17.5" becomes "17.500000".
                        if (!string.IsNullOrEmpty(pago.TipoCambioP))
                            this.AddToList(Convert.ToDecimal(pago.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                        // Monto is parsed and reformatted with CantidadDecimales, so "1500" at two
                        // decimals becomes "1500.00".
                        if (!string.IsNullOrEmpty(pago.Monto))
                            this.AddToList(Convert.ToDecimal(pago.Monto).ToString(format).Replace(",", "").Trim());
                        if (!string.IsNullOrEmpty(pago.NumOperacion))
                            this.AddToList(pago.NumOperacion);
                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                            this.AddToList(pago.RfcEmisorCtaOrd);
                        if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                            this.AddToList(pago.NomBancoOrdExt);
                        if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                            this.AddToList(pago.CtaOrdenante);
                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                            this.AddToList(pago.RfcEmisorCtaBen);
                        if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                            this.AddToList(pago.CtaBeneficiario);
                        if (!string.IsNullOrEmpty(pago.TipoCadPago))
                            this.AddToList(pago.TipoCadPago);
                        if (!string.IsNullOrEmpty(pago.CertPago))
                            this.AddToList(pago.CertPago);
                        if (!string.IsNullOrEmpty(pago.CadPago))
                            this.AddToList(pago.CadPago);
                        if (!string.IsNullOrEmpty(pago.SelloPago))
                            this.AddToList(pago.SelloPago);

                        // Each related document writes its id, series, folio, currency, optional
                        // six-decimal exchange rate, method, installment number and the three
                        // balances, skipping empty strings.
                        if (pago.Documentos != null) {
                            foreach (Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado dr in pago.Documentos) {
                                if (!string.IsNullOrEmpty(dr.IdDocumento))
                                    this.AddToList(dr.IdDocumento);
                                if (!string.IsNullOrEmpty(dr.Serie))
                                    this.AddToList(dr.Serie);
                                if (!string.IsNullOrEmpty(dr.Folio))
                                    this.AddToList(dr.Folio);
                                if (!string.IsNullOrEmpty(dr.MonedaDR))
                                    this.AddToList(dr.MonedaDR);
                                // TipoCambioDR gets six decimals like TipoCambioP, for example "1"
                                // becomes "1.000000".
                                if (!string.IsNullOrEmpty(dr.TipoCambioDR))
                                    this.AddToList(Convert.ToDecimal(dr.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                if (!string.IsNullOrEmpty(dr.MetodoDePagoDR))
                                    this.AddToList(dr.MetodoDePagoDR);
                                if (!string.IsNullOrEmpty(dr.NumParcialidad))
                                    this.AddToList(dr.NumParcialidad);
                                // Prior balance, amount paid and remaining balance are each parsed
                                // and given CantidadDecimales. With two decimals, "1000", "250"
                                // and "750" become "1000.00", "250.00" and "750.00".
                                if (!string.IsNullOrEmpty(dr.ImpSaldoAnt))
                                    this.AddToList(Convert.ToDecimal(dr.ImpSaldoAnt).ToString(format).Replace(",", "").Trim());
                                if (!string.IsNullOrEmpty(dr.ImpPagado))
                                    this.AddToList(Convert.ToDecimal(dr.ImpPagado).ToString(format).Replace(",", "").Trim());
                                if (!string.IsNullOrEmpty(dr.ImpSaldoInsoluto))
                                    this.AddToList(Convert.ToDecimal(dr.ImpSaldoInsoluto).ToString(format).Replace(",", "").Trim());
                            }
                        }

                        // Inside payment taxes, totals, rates and amounts are copied as stored,
                        // with no parsing or reformatting. Their text must already be in final
                        // form.
                        if (pago.Impuestos != null) {
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Impuestos i in pago.Impuestos) {
                                if (!string.IsNullOrEmpty(i.TotalImpuestosRetenidos))
                                    this.AddToList(i.TotalImpuestosRetenidos);
                                if (!string.IsNullOrEmpty(i.TotalImpuestosTrasladados))
                                    this.AddToList(i.TotalImpuestosTrasladados);

                                // Retentions of one tax group come before its transfers. Each
                                // retention writes its tax and amount when non-empty.
                                if (i.Retenciones != null) {
                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Retencion r in i.Retenciones) {
                                        if (!string.IsNullOrEmpty(r.Impuesto))
                                            this.AddToList(r.Impuesto);
                                        if (!string.IsNullOrEmpty(r.Importe))
                                            this.AddToList(r.Importe);
                                    }
                                }
                                if (i.Traslados != null) {
                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Traslado t in i.Traslados) {
                                        if (!string.IsNullOrEmpty(t.Impuesto))
                                            this.AddToList(t.Impuesto);
                                        if (!string.IsNullOrEmpty(t.TipoFactor))
                                            this.AddToList(t.TipoFactor);
                                        if (!string.IsNullOrEmpty(t.TasaOCuota))
                                            this.AddToList(t.TasaOCuota);
                                        if (!string.IsNullOrEmpty(t.Importe))
                                            this.AddToList(t.Importe);
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion
                #region COMERCIOEXTERIOR

                // The pattern matches any run of two or more spaces. Paired with Trim, it turns "
                // Av.   Reforma  " into "Av. Reforma". It is applied to address parts and the
                // recipient name, but not to postal codes or other identifiers.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null) {
                    System.Text.RegularExpressions.RegexOptions options = System.Text.RegularExpressions.RegexOptions.None;
                    System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex("[ ]{2,}", options);
                    // Every foreign-trade entry in the list is written in turn, with its header,
                    // issuer, owner, receiver, addressee and goods.
                    foreach (Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity comercioExterior in comprobante.Complemento.ComercioExterior) {
                        if (!string.IsNullOrEmpty(comercioExterior.Version)) this.AddToList(comercioExterior.Version);
                        if (!string.IsNullOrEmpty(comercioExterior.MotivoTraslado)) this.AddToList(comercioExterior.MotivoTraslado);
                        if (!string.IsNullOrEmpty(comercioExterior.TipoOperacion)) this.AddToList(comercioExterior.TipoOperacion);
                        if (!string.IsNullOrEmpty(comercioExterior.ClaveDePedimento)) this.AddToList(comercioExterior.ClaveDePedimento);
                        // CertificadoOrigen and Subdivision are nullable. Each is written through
                        // ToString only when it holds a value.
                        if (comercioExterior.CertificadoOrigen.HasValue) this.AddToList(comercioExterior.CertificadoOrigen.ToString());
                        if (!string.IsNullOrEmpty(comercioExterior.NumCertificadoOrigen)) this.AddToList(comercioExterior.NumCertificadoOrigen);
                        if (!string.IsNullOrEmpty(comercioExterior.NumeroExportadorConfiable)) this.AddToList(comercioExterior.NumeroExportadorConfiable);
                        if (!string.IsNullOrEmpty(comercioExterior.Incoterm)) this.AddToList(comercioExterior.Incoterm);
                        if (comercioExterior.Subdivision.HasValue) this.AddToList(comercioExterior.Subdivision.ToString());
                        if (!string.IsNullOrEmpty(comercioExterior.Observaciones)) this.AddToList(comercioExterior.Observaciones);
                        // TipoCambioUSD is written with its default ToString when non-zero.
                        // TotalUSD on the next line is always written with two decimals.
                        if (comercioExterior.TipoCambioUSD != 0) this.AddToList(comercioExterior.TipoCambioUSD.ToString());
                        this.AddToList(comercioExterior.TotalUSD.ToString("N2").Replace(",", "").Trim());
                        // Emisor and its Domicilio are read without null checks, so both must be
                        // present on every foreign-trade entry.
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Curp)) this.AddToList(comercioExterior.Emisor.Curp);
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Calle)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Calle.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.NumeroExterior)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.NumeroExterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.NumeroInterior)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.NumeroInterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Colonia)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Colonia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Localidad)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Localidad.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Referencia)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Referencia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Municipio)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Municipio.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Estado)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Estado.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.Pais)) this.AddToList(regex.Replace(comercioExterior.Emisor.Domicilio.Pais.Trim(), " "));
                        // Postal codes are copied as they are, without trimming or space
                        // reduction.
                        if (!string.IsNullOrEmpty(comercioExterior.Emisor.Domicilio.CodigoPostal)) this.AddToList(comercioExterior.Emisor.Domicilio.CodigoPostal);
                        // The owner block needs a Propietario whose id is not the empty string. A
                        // null id passes this test, but the inner checks then skip it.
                        if (comercioExterior.Propietario != null && comercioExterior.Propietario.PropietarioNumRegIdTrib != "") {
                            if (!string.IsNullOrEmpty(comercioExterior.Propietario.PropietarioNumRegIdTrib)) this.AddToList(comercioExterior.Propietario.PropietarioNumRegIdTrib);
                            if (!string.IsNullOrEmpty(comercioExterior.Propietario.ResidenciaFiscal)) this.AddToList(comercioExterior.Propietario.ResidenciaFiscal);
                        }
                        // Receptor, its Domicilio, Destinatario and its Domicilio are also read
                        // without null checks and must exist.
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.NumRegIdTrib)) this.AddToList(comercioExterior.Receptor.NumRegIdTrib);
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Calle)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Calle.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.NumeroExterior)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.NumeroExterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.NumeroInterior)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.NumeroInterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Colonia)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Colonia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Localidad)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Localidad.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Referencia)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Referencia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Municipio)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Municipio.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Estado)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Estado.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.Pais)) this.AddToList(regex.Replace(comercioExterior.Receptor.Domicilio.Pais.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Receptor.Domicilio.CodigoPostal)) this.AddToList(comercioExterior.Receptor.Domicilio.CodigoPostal);
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.NumRegIdTrib)) this.AddToList(comercioExterior.Destinatario.NumRegIdTrib);
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Nombre)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Nombre.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Calle)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Calle.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.NumeroExterior)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.NumeroInterior)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Colonia)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Colonia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Localidad)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Localidad.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Referencia)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Referencia.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Municipio)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Municipio.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Estado)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Estado.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.Pais)) this.AddToList(regex.Replace(comercioExterior.Destinatario.Domicilio.Pais.Trim(), " "));
                        if (!string.IsNullOrEmpty(comercioExterior.Destinatario.Domicilio.CodigoPostal)) this.AddToList(comercioExterior.Destinatario.Domicilio.CodigoPostal);
                        // Mercancias, and each item's DescripcionesEspecificas, must be non-null
                        // for the foreach loops to run.
                        foreach (Entities.ComercioExteriorConstruccion.CLS_Mercancia item in comercioExterior.Mercancias) {
                            if (!string.IsNullOrEmpty(item.NoIdentificacion)) this.AddToList(item.NoIdentificacion);
                            if (!string.IsNullOrEmpty(item.FraccionArancelaria)) this.AddToList(item.FraccionArancelaria);
                            // Customs quantity and customs unit value are written with their
                            // default ToString, and only when non-zero.
                            if (item.CantidadAduana != 0) this.AddToList(item.CantidadAduana.ToString().Replace(",", "").Trim());
                            if (!string.IsNullOrEmpty(item.UnidadAduana)) this.AddToList(item.UnidadAduana);
                            if (item.ValorUnitarioAduana != 0) this.AddToList(item.ValorUnitarioAduana.ToString());
                            // ValorDolares is always written with two decimals, for example 1234.5
                            // becomes "1234.50".
                            this.AddToList(item.ValorDolares.ToString("N2").Replace(",", "").Trim());
                            // Each specific description adds brand, model, submodel and serial
                            // number when non-empty.
                            foreach (Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica descripcionEspecifica in item.DescripcionesEspecificas) {
                                if (!string.IsNullOrEmpty(descripcionEspecifica.Marca)) this.AddToList(descripcionEspecifica.Marca);
                                if (!string.IsNullOrEmpty(descripcionEspecifica.Modelo)) this.AddToList(descripcionEspecifica.Modelo);
                                if (!string.IsNullOrEmpty(descripcionEspecifica.SubModelo)) this.AddToList(descripcionEspecifica.SubModelo);
                                if (!string.IsNullOrEmpty(descripcionEspecifica.NumeroSerie)) this.AddToList(descripcionEspecifica.NumeroSerie);
                            }
                        }
                    }
                }
                #endregion
                #region INE
                // Each INE entry writes its header values, then for every entity its key and scope
                // followed by the non-zero accounting ids of that entity. Entidad and each
                // Contabilidad list must be non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null) {
                    foreach (Entities.INEConstruccion.CLS_INEEntity ine in comprobante.Complemento.INEConstruccion) {
                        if (!string.IsNullOrEmpty(ine.Version)) AddToList(ine.Version);
                        if (!string.IsNullOrEmpty(ine.TipoProceso)) AddToList(ine.TipoProceso);
                        if (!string.IsNullOrEmpty(ine.TipoComite)) AddToList(ine.TipoComite);
                        // A zero IdContabilidad is treated as absent at both the entry and the
                        // accounting level.
                        if (ine.IdContabilidad != 0) AddToList(ine.IdContabilidad.ToString());

                        foreach (Entities.INEConstruccion.CLS_Entidad entidad in ine.Entidad) {
                            if (!string.IsNullOrEmpty(entidad.ClaveEntidad)) AddToList(entidad.ClaveEntidad);
                            if (!string.IsNullOrEmpty(entidad.Ambito)) AddToList(entidad.Ambito);

                            foreach (Entities.INEConstruccion.CLS_Contabilidad Conta in entidad.Contabilidad) {
                                if (Conta.IdContabilidad != 0) AddToList(Conta.IdContabilidad.ToString());
                            }
                        }
                    }
                }

                #endregion

                #region CARTA PORTE 2.0

                // The carta porte section is produced by a separate method that receives the same
                // comprobante, decimal count and configuration. Its place here, after INE and
                // before payroll, fixes where any fields it adds fall in the chain.
                this.GeneraCadena_CartaPorte20(comprobante, CantidadDecimales, configuracion);

                #endregion

                #region 2019-12-21
                #region NOMINA

                // Each payroll complement in the list writes a full block: header, totals, issuer,
                // receiver, perceptions, deductions, other payments and disabilities.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null) {
                    foreach (Entities.Complementos.Nomina12.NominaEntity nomina_ in comprobante.Complemento.NominaEntity12) {
                        Entities.Complementos.Nomina12.NominaEntity nomina = nomina_;
                        // The version, payroll type and the three dates are unconditional. Dates
                        // use yyyy-MM-dd.
                        this.AddToList(nomina.Version);
                        this.AddToList(nomina.TipoNomina);
                        this.AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                        this.AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                        this.AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                        // Days paid always get three decimals, so 15 becomes "15.000".
                        this.AddToList(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));

                        // Total perceptions and total deductions are written only when non-zero.
                        if (nomina.TotalPercepciones != 0) this.AddToList(nomina.TotalPercepciones.ToString(format).Replace(",", ""));
                        if (nomina.TotalDeducciones != 0) this.AddToList(nomina.TotalDeducciones.ToString(format).Replace(",", ""));

                        // TotalOtrosPagos is considered only when there are other payments. A
                        // non-zero total is written. A zero total is still written, as "0.00" at
                        // two decimals, only when the list holds exactly one payment of type
                        // "002".
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0) {
                            if (nomina.TotalOtrosPagos != 0)
                                this.AddToList(nomina.TotalOtrosPagos.ToString(format).Replace(",", ""));
                            else {
                                if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == 0)
                                    this.AddToList(nomina.TotalOtrosPagos.ToString(format).Replace(",", ""));
                            }
                        }

                        // These reads of Emisor have no null check, so every payroll item needs an
                        // Emisor.
                        if (!string.IsNullOrEmpty(nomina.Emisor.Curp)) this.AddToList(nomina.Emisor.Curp);
                        if (!string.IsNullOrEmpty(nomina.Emisor.RegistroPatronal)) this.AddToList(nomina.Emisor.RegistroPatronal);
                        if (!string.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen)) this.AddToList(nomina.Emisor.RfcPatronOrigen);
                        // When EntidadSNCF is present, MontoRecursoPropio is always written after
                        // the optional OrigenRecurso.
                        if (nomina.Emisor.EntidadSNCF != null) {
                            if (!string.IsNullOrEmpty(nomina.Emisor.EntidadSNCF.OrigenRecurso)) this.AddToList(nomina.Emisor.EntidadSNCF.OrigenRecurso);

                            this.AddToList(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(format).Replace(",", ""));
                        }

                        // Receptor fields are mostly optional strings. The start date is skipped
                        // when it is DateTime.MinValue, and the salary amounts are skipped when
                        // zero.
                        if (nomina.Receptor != null) {
                            if (!string.IsNullOrEmpty(nomina.Receptor.Curp)) this.AddToList(nomina.Receptor.Curp);
                            if (!string.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial)) this.AddToList(nomina.Receptor.NumSeguridadSocial);

                            if (nomina.Receptor.FechaInicioRelLaboral != DateTime.MinValue) this.AddToList(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));

                            if (!string.IsNullOrEmpty(nomina.Receptor.Antigüedad)) this.AddToList(nomina.Receptor.Antigüedad.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoContrato)) this.AddToList(nomina.Receptor.TipoContrato);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Sindicalizado)) this.AddToList(nomina.Receptor.Sindicalizado.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoJornada)) this.AddToList(nomina.Receptor.TipoJornada);
                            // TipoRegimen and ClaveEntFed are written unconditionally with their
                            // ToString text.
                            this.AddToList(nomina.Receptor.TipoRegimen.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.NumEmpleado)) this.AddToList(nomina.Receptor.NumEmpleado);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Departamento)) this.AddToList(nomina.Receptor.Departamento);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Puesto)) this.AddToList(nomina.Receptor.Puesto);
                            if (!string.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto)) this.AddToList(nomina.Receptor.RiesgoPuesto.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.PeriodicidadPago)) this.AddToList(nomina.Receptor.PeriodicidadPago);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Banco)) this.AddToList(nomina.Receptor.Banco.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.CuentaBancaria)) this.AddToList(nomina.Receptor.CuentaBancaria.ToString());
                            if (nomina.Receptor.SalarioBaseCotApor != 0) this.AddToList(nomina.Receptor.SalarioBaseCotApor.ToString(format).Replace(",", ""));
                            if (nomina.Receptor.SalarioDiarioIntegrado != 0) this.AddToList(nomina.Receptor.SalarioDiarioIntegrado.ToString(format).Replace(",", ""));
                            this.AddToList(nomina.Receptor.ClaveEntFed.ToString());

                            // Each subcontracting record writes the RFC and the time percentage
                            // with the CantidadDecimales format.
                            if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0) {
                                foreach (Entities.Complementos.Nomina12.SubContratacionEntity subContrataciones in nomina.Receptor.SubContrataciones) {
                                    this.AddToList(subContrataciones.RfcLabora.ToString());
                                    this.AddToList(subContrataciones.PorcentajeTiempo.ToString(format).Replace(",", ""));
                                }
                            }
                        }

                        // Perception subtotals are skipped when zero, but TotalGravado and
                        // TotalExento are always written, including zero.
                        if (nomina.Percepciones != null) {
                            if (nomina.Percepciones.TotalSueldos != 0) this.AddToList(nomina.Percepciones.TotalSueldos.ToString(format).Replace(",", ""));
                            if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0) this.AddToList(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(format).Replace(",", ""));
                            if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0) this.AddToList(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(format).Replace(",", ""));

                            this.AddToList(nomina.Percepciones.TotalGravado.ToString(format).Replace(",", ""));
                            this.AddToList(nomina.Percepciones.TotalExento.ToString(format).Replace(",", ""));

                            // Each perception writes type, key and concept when non-empty, then
                            // taxable and exempt amounts always, then share data and overtime
                            // entries if present.
                            if (nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0) {
                                foreach (Entities.Complementos.Nomina12.PercepcionEntity percepciones in nomina.Percepciones.Percepciones) {
                                    if (!string.IsNullOrEmpty(percepciones.TipoPercepcion)) this.AddToList(percepciones.TipoPercepcion);
                                    if (!string.IsNullOrEmpty(percepciones.Clave)) this.AddToList(percepciones.Clave);
                                    if (!string.IsNullOrEmpty(percepciones.Concepto)) this.AddToList(percepciones.Concepto);

                                    this.AddToList(percepciones.ImporteGravado.ToString(format).Replace(",", ""));
                                    this.AddToList(percepciones.ImporteExento.ToString(format).Replace(",", ""));

                                    if (percepciones.AccionesOTitulos != null) {
                                        this.AddToList(percepciones.AccionesOTitulos.ValorMercado.ToString(format).Replace(",", ""));
                                        this.AddToList(percepciones.AccionesOTitulos.PrecioAlOtorgarse.ToString(format).Replace(",", ""));
                                    }

                                    // Each overtime entry writes days and hours with default
                                    // ToString, its type, and the paid amount with
                                    // CantidadDecimales.
                                    if (percepciones.HorasExtra != null && percepciones.HorasExtra.Count > 0) {
                                        foreach (Entities.Complementos.Nomina12.HorasExtraEntity horasExtra in percepciones.HorasExtra) {
                                            this.AddToList(horasExtra.Dias.ToString().Replace(",", ""));
                                            this.AddToList(horasExtra.TipoHoras.ToString());
                                            this.AddToList(horasExtra.HorasExtra.ToString().Replace(",", ""));
                                            this.AddToList(horasExtra.ImportePagado.ToString(format).Replace(",", ""));
                                        }
                                    }
                                }
                            }

                            // Pension amounts paid at once, in installments or daily are each
                            // skipped when zero. Cumulative and non-cumulative income are always
                            // written.
                            if (nomina.Percepciones.JubilacionPensionRetiro != null) {
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0) {
                                    this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(format).Replace(",", ""));
                                }
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0) {
                                    this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(format).Replace(",", ""));
                                }
                                if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0) {
                                    this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(format).Replace(",", ""));
                                }

                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(format).Replace(",", ""));
                            }

                            // Severance data is written as five values with no zero checks.
                            // NumAñosServicio uses its default ToString.
                            if (nomina.Percepciones.SeparacionIndemnizacion != null) {
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(format).Replace(",", ""));
                            }
                        }

                        // Deduction totals are written only when non-zero. Each deduction then
                        // writes its type always, key and concept when non-empty, and its amount
                        // always.
                        if (nomina.Deducciones != null) {
                            if (nomina.Deducciones.TotalOtrasDeducciones != 0) this.AddToList(nomina.Deducciones.TotalOtrasDeducciones.ToString(format).Replace(",", ""));
                            if (nomina.Deducciones.TotalImpuestosRetenidos != 0) this.AddToList(nomina.Deducciones.TotalImpuestosRetenidos.ToString(format).Replace(",", ""));

                            if (nomina.Deducciones.Deducciones != null) {
                                foreach (Entities.Complementos.Nomina12.DeduccionEntity deduccion in nomina.Deducciones.Deducciones) {
                                    this.AddToList(deduccion.TipoDeduccion.ToString());
                                    if (!string.IsNullOrEmpty(deduccion.Clave)) this.AddToList(deduccion.Clave);
                                    if (!string.IsNullOrEmpty(deduccion.Concepto)) this.AddToList(deduccion.Concepto);

                                    this.AddToList(deduccion.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                        }

                        // Other payments are listed after the deductions, even though their total
                        // is written near the start of the payroll block. Type, key, concept and
                        // amount are written unconditionally.
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0) {
                            foreach (Entities.Complementos.Nomina12.OtroPagoEntity otroPago in nomina.OtrosPagos) {
                                this.AddToList(otroPago.TipoOtroPago);
                                this.AddToList(otroPago.Clave);
                                this.AddToList(otroPago.Concepto);
                                this.AddToList(otroPago.Importe.ToString(format).Replace(",", ""));

                                // Subsidy and balance-compensation data are added only when their
                                // objects exist. The compensation year uses default ToString.
                                if (otroPago.SubsidioAlEmpleo != null)
                                    this.AddToList(otroPago.SubsidioAlEmpleo.SubsidioCausado.ToString(format).Replace(",", ""));

                                if (otroPago.CompensacionSaldosAFavor != null) {
                                    this.AddToList(otroPago.CompensacionSaldosAFavor.SaldoAFavor.ToString(format).Replace(",", ""));
                                    this.AddToList(otroPago.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                    this.AddToList(otroPago.CompensacionSaldosAFavor.RemanenteSalFav.ToString(format).Replace(",", ""));
                                }
                            }
                        }

                        // Each disability writes days, type and monetary amount with no zero
                        // checks.
                        if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0) {
                            foreach (Entities.Complementos.Nomina12.IncapacidadEntity incapacidades in nomina.Incapacidades) {
                                this.AddToList(incapacidades.DiasIncapacidad.ToString().Replace(",", ""));
                                this.AddToList(incapacidades.TipoIncapacidad.ToString());
                                this.AddToList(incapacidades.ImporteMonetario.ToString(format).Replace(",", ""));
                            }
                        }
                    }
                }
                #endregion
                #endregion
                #endregion

                #region NOTARIOSPUBLICOS
                // Except for Version, notary fields are written without emptiness checks. Each
                // present object always adds a fixed number of fields, whatever their values.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null) {
                    Entities.NotariosPublicosEntity.NotariosPublicosEntity notariospublicos = comprobante.Complemento.NotariosPublicos;
                    if (!string.IsNullOrEmpty(notariospublicos.Version))
                        this.AddToList(notariospublicos.Version);
                    // Every property description adds exactly eleven values, from the property
                    // type through the postal code.
                    if (notariospublicos.DescInmuebles != null) {
                        foreach (Entities.NotariosPublicosEntity.DescInmueble descInmuebles in notariospublicos.DescInmuebles) {
                            this.AddToList(descInmuebles.TipoInmueble);
                            this.AddToList(descInmuebles.Calle);
                            this.AddToList(descInmuebles.NoExterior);
                            this.AddToList(descInmuebles.NoInterior);
                            this.AddToList(descInmuebles.Colonia);
                            this.AddToList(descInmuebles.Localidad);
                            this.AddToList(descInmuebles.Referencia);
                            this.AddToList(descInmuebles.Municipio);
                            this.AddToList(descInmuebles.Estado);
                            this.AddToList(descInmuebles.Pais);
                            this.AddToList(descInmuebles.CodigoPostal);
                        }
                    }
                    if (notariospublicos.DatosOeracion != null) {
                        // Convert.ToString turns the instrument number and the notary number into
                        // text. The date uses yyyy-MM-dd, and the three amounts use
                        // CantidadDecimales.
                        this.AddToList(Convert.ToString(notariospublicos.DatosOeracion.NumInstrumentoNotarial));
                        this.AddToList(notariospublicos.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        this.AddToList(notariospublicos.DatosOeracion.MontoOperacion.ToString(format).Replace(",", ""));
                        this.AddToList(notariospublicos.DatosOeracion.Subtotal.ToString(format).Replace(",", ""));
                        this.AddToList(notariospublicos.DatosOeracion.IVA.ToString(format).Replace(",", ""));
                    }
                    if (notariospublicos.DatosNotario != null) {
                        this.AddToList(notariospublicos.DatosNotario.CURP);
                        this.AddToList(Convert.ToString(notariospublicos.DatosNotario.NumNotaria));
                        this.AddToList(notariospublicos.DatosNotario.EntidadFederativa);
                        this.AddToList(notariospublicos.DatosNotario.Adscripcion);
                    }
                    // For the transferring party, the CoproSocConyugalE flag comes first, then the
                    // single-person data if present, then each co-owner with name parts, RFC, CURP
                    // and percentage.
                    if (notariospublicos.DatosEnajenante != null) {
                        this.AddToList(notariospublicos.DatosEnajenante.CoproSocConyugalE);
                        if (notariospublicos.DatosEnajenante.DatosUnEnajenante != null) {
                            this.AddToList(notariospublicos.DatosEnajenante.DatosUnEnajenante.Nombre);
                            this.AddToList(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            this.AddToList(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            this.AddToList(notariospublicos.DatosEnajenante.DatosUnEnajenante.RFC);
                            this.AddToList(notariospublicos.DatosEnajenante.DatosUnEnajenante.CURP);
                        }
                        if (notariospublicos.DatosEnajenante.DatosEnajenanteCopSC != null) {
                            foreach (Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notariospublicos.DatosEnajenante.DatosEnajenanteCopSC) {
                                this.AddToList(datosEnajenanteCopSC.Nombre);
                                this.AddToList(datosEnajenanteCopSC.ApellidoPaterno);
                                this.AddToList(datosEnajenanteCopSC.ApellidoMaterno);
                                this.AddToList(datosEnajenanteCopSC.RFC);
                                this.AddToList(datosEnajenanteCopSC.CURP);
                                this.AddToList(datosEnajenanteCopSC.Porcentaje.ToString(format).Replace(",", ""));
                            }
                        }
                    }
                    // The acquiring party follows the same layout as the transferring party and
                    // also reads a property named CoproSocConyugalE.
                    if (notariospublicos.DatosAdquiriente != null) {
                        this.AddToList(notariospublicos.DatosAdquiriente.CoproSocConyugalE);
                        if (notariospublicos.DatosAdquiriente.DatosUnAdquiriente != null) {
                            this.AddToList(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            this.AddToList(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            this.AddToList(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            this.AddToList(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            this.AddToList(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }
                        if (notariospublicos.DatosAdquiriente.DatosAdquirientesCopSC != null) {
                            foreach (Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in notariospublicos.DatosAdquiriente.DatosAdquirientesCopSC) {
                                this.AddToList(datosAdquirientesCopSC.Nombre);
                                this.AddToList(datosAdquirientesCopSC.ApellidoPaterno);
                                this.AddToList(datosAdquirientesCopSC.ApellidoMaterno);
                                this.AddToList(datosAdquirientesCopSC.RFC);
                                this.AddToList(datosAdquirientesCopSC.CURP);
                                this.AddToList(datosAdquirientesCopSC.Porcentaje.ToString(format).Replace(",", ""));
                            }
                        }
                    }
                }
                #endregion

                #region SERVICIOS PARCIALES

                // Each partial-services entry writes version and permit number, then the property
                // address parts in order when non-empty. Inmueble must be non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null) {
                    foreach (Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity servicioParcial in comprobante.Complemento.ServiciosParciales) {
                        if (!string.IsNullOrEmpty(servicioParcial.Version)) this.AddToList(servicioParcial.Version);
                        if (!string.IsNullOrEmpty(servicioParcial.NumPerLicoAut)) this.AddToList(servicioParcial.NumPerLicoAut);

                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Calle)) this.AddToList(servicioParcial.Inmueble.Calle);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.NoExterior)) this.AddToList(servicioParcial.Inmueble.NoExterior);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.NoInterior)) this.AddToList(servicioParcial.Inmueble.NoInterior);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Colonia)) this.AddToList(servicioParcial.Inmueble.Colonia);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Localidad)) this.AddToList(servicioParcial.Inmueble.Localidad);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Referencia)) this.AddToList(servicioParcial.Inmueble.Referencia);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Municipio)) this.AddToList(servicioParcial.Inmueble.Municipio);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.Estado)) this.AddToList(servicioParcial.Inmueble.Estado);
                        if (!string.IsNullOrEmpty(servicioParcial.Inmueble.CodigoPostal)) this.AddToList(servicioParcial.Inmueble.CodigoPostal);
                    }
                }
                #endregion

                #region VEHICULOUSADO
                // For the used-vehicle complement, acquisition amount, sale amount and Valor are
                // always written with CantidadDecimales. The descriptive strings are written only
                // when non-empty.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null) {
                    Entities.Complementos.VehiculoUsadoEntity vehiculousado = comprobante.Complemento.VehiculoUsado;
                    if (!string.IsNullOrEmpty(vehiculousado.Version)) AddToList(vehiculousado.Version);
                    AddToList(vehiculousado.MontoAdquisicion.ToString(format).Replace(",", ""));
                    AddToList(vehiculousado.MontoEnajenacion.ToString(format).Replace(",", ""));
                    if (!string.IsNullOrEmpty(vehiculousado.ClaveVehicular)) AddToList(vehiculousado.ClaveVehicular);
                    if (!string.IsNullOrEmpty(vehiculousado.Marca)) AddToList(vehiculousado.Marca);
                    if (!string.IsNullOrEmpty(vehiculousado.Tipo)) AddToList(vehiculousado.Tipo);
                    if (!string.IsNullOrEmpty(vehiculousado.Modelo)) AddToList(vehiculousado.Modelo);
                    if (!string.IsNullOrEmpty(vehiculousado.NumeroMotor)) AddToList(vehiculousado.NumeroMotor);
                    if (!string.IsNullOrEmpty(vehiculousado.NumeroSerie)) AddToList(vehiculousado.NumeroSerie);
                    if (!string.IsNullOrEmpty(vehiculousado.NIV)) AddToList(vehiculousado.NIV);
                    AddToList(vehiculousado.Valor.ToString(format).Replace(",", ""));
                    // Customs data goes in only as a group keyed on AduanaNumero: the number, the
                    // date as yyyy-MM-dd, then the office if non-empty.
                    if (!string.IsNullOrEmpty(vehiculousado.AduanaNumero)) {
                        if (!string.IsNullOrEmpty(vehiculousado.AduanaNumero)) AddToList(vehiculousado.AduanaNumero);
                        AddToList(vehiculousado.AduanaFecha.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(vehiculousado.Aduana)) AddToList(vehiculousado.Aduana);
                    }
                }
                #endregion

                #region LeyendasFiscales
                // Fiscal legends are written only when at least one legend exists.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count>0) {
                    // Version is trimmed before the emptiness test, so it must be non-null
                    // whenever legends are present.
                    if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());

                    foreach (Entities.Complementos.CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas) {
                        // Each legend part is null-checked, trimmed and written only if text
                        // remains. The order is disposition, norm, then legend text.
                        if (leyenda.disposicionFiscal != null && !string.IsNullOrEmpty(leyenda.disposicionFiscal.Trim())) AddToList(leyenda.disposicionFiscal.Trim());
                        if (leyenda.norma != null && !string.IsNullOrEmpty(leyenda.norma.Trim())) AddToList(leyenda.norma.Trim());
                        if (leyenda.textoLeyenda != null && !string.IsNullOrEmpty(leyenda.textoLeyenda.Trim())) AddToList(leyenda.textoLeyenda.Trim());
                    }
                }
                #endregion

                // The collected values are joined with "|" and framed with "||". Fields "3.3", "A"
                // and "100" give "||3.3|A|100||". An empty list would give "||||".
                result = "||" + String.Join("|", this._fields.ToArray()) + "||";
            }
            catch (Exception ex) {
                // Any exception from the steps above, such as a parse failure in Convert.ToDecimal
                // or a missing nested object, leaves this method and reaches the caller.
                throw ex;
            }
            // Only reached after the join on the last line of the try block has succeeded, so the
            // value returned is always the framed chain.
            return result;
        }
    }
}
