/*
 * Turns a Comprobante into one pipe-delimited string. GeneraCadena clears the shared _fields list
 * and walks the document in a fixed order: header, related CFDIs, issuer and receiver, then each
 * line item with its taxes and embedded complements, then document-level taxes, and then each
 * attached complement. Every value goes through AddToList, and at the end _fields is joined with
 * '|' and wrapped in '||'. Numbers are written with .NET "N" patterns and their commas removed;
 * most money amounts use CantidadDecimales, while quantities, unit prices and rates use fixed
 * precisions. Many optional values are skipped when null, empty or zero, so the field count varies
 * from document to document. The carta porte part is handed to GeneraCadena_CartaPorte20 while
 * _fields is still being filled, and because _fields is instance state, two calls on the same
 * instance must not run at the same time.
 */
using System;
using System.Collections.Generic;
using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.ComercioExteriorConstruccion;
using System.Text.RegularExpressions;
using CFDLib.Entities.Servicios_parciales_construccion;
using CFDLib.Entities.NotariosPublicosEntity;
using CFDLib.Entities.INEConstruccion;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Funcion que permite generar la cadena original para firmar el comprobante
        /// </summary>
        /// <param name="comprobante">Entidad del objeto comprobante que contiene los datos obtenidos del xml </param>
        /// <returns>Retorna un string con la cadena original <see cref="System.String"/></returns>
        public string GeneraCadena(Comprobante comprobante, short CantidadDecimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // Declared outside the try so it can be returned after the try; it is only assigned
            // once every field has been collected without an exception.
            string resultado;
            try
            {
                // Builds the numeric pattern shared by most money amounts, e.g. CantidadDecimales
                // 2 gives "N2", so 1234.5 becomes "1,234.50" and, once commas are removed,
                // "1234.50". This relies on a current culture that uses a comma for grouping and a
                // dot for decimals.
                string formato = string.Format("N{0}", CantidadDecimales);

                // Starting a new list on every call keeps fields from an earlier call on this
                // instance out of the result; anything GeneraCadena_CartaPorte20 contributes must
                // go into this same list.
                _fields = new System.Collections.Generic.List<string>();
                // The order of the AddToList calls below is the order of the fields in the final
                // string, so moving any block changes the output even when the data is the same.
                AddToList(comprobante.Version);

                // Serie and Folio are optional; a null value adds no field at all, so the
                // positions of later fields shift by one for each absent value.
                if (comprobante.Serie != null)
                    AddToList(comprobante.Serie);

                if (comprobante.Folio != null)
                    AddToList(comprobante.Folio.ToString());

                // The sortable "s" pattern already yields a value such as 2017-07-01T10:30:00,
                // with a 'T' and dashes, independent of culture.
                AddToList(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-'));

                // FormaPago is left out for types "T" and "P", compared without regard to case,
                // and also when it is null or empty.
                if (!string.IsNullOrEmpty(comprobante.FormaPago) && (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && (string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)))
                    AddToList(comprobante.FormaPago);

                // NoCertificado is always added, with no null check, so it must be set before this
                // call.
                AddToList(comprobante.NoCertificado);

                // CondicionesDePago is trimmed, and it is skipped when it is whitespace only or
                // when the type is "T", "P" or "N".
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago)
                    && (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && (string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                    && (string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)))
                    AddToList(comprobante.CondicionesDePago.Trim());

                // With a payment-receipt complement, SubTotal is written with its plain ToString,
                // so it keeps whatever digits the value carries. Otherwise it is padded to
                // CantidadDecimales, e.g. 0 with N2 gives "0.00".
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    AddToList(comprobante.SubTotal.ToString().Replace(",", ""));
                else
                    AddToList(comprobante.SubTotal.ToString(formato).Replace(",", ""));

                // Descuento appears only when it is positive; a zero discount adds no field.
                if (comprobante.Descuento > 0)
                    AddToList(comprobante.Descuento.ToString(formato).Replace(",", ""));

                // Moneda is trimmed and always added, so it must not be null.
                AddToList(comprobante.Moneda.Trim());
                // The exchange rate is left out when it is zero or the currency is XXX. A rate of
                // exactly 1 is written as "1"; any other rate gets six decimals, e.g. 18.5 becomes
                // "18.500000".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != enumMoneda.XXX.ToString())
                    AddToList((comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0") : comprobante.TipoCambio.ToString("N6")));


                // Total follows the same split as SubTotal: plain ToString under a payment-receipt
                // complement, CantidadDecimales otherwise.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    AddToList(comprobante.Total.ToString().Replace(",", ""));
                else
                    AddToList(comprobante.Total.ToString(formato).Replace(",", ""));


                // TipoDeComprobante is always added; the type checks in this method compare it to
                // "T", "P" and "N" without regard to case.
                AddToList(comprobante.TipoDeComprobante);

                // MetodoPago follows the same rule as FormaPago: omitted when empty or for types
                // "T" and "P".
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && (string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)))
                    AddToList(comprobante.MetodoPago);

                // LugarExpedicion is always added; Confirmacion is added only when it is not null.
                AddToList(comprobante.LugarExpedicion);

                if (comprobante.Confirmacion != null)
                    AddToList(comprobante.Confirmacion);

                // For related CFDIs, TipoRelacion comes first and then one UUID per related entry
                // in list order; an empty or null list adds only TipoRelacion.
                if (comprobante.CfdiRelacionados != null)
                {
                    AddToList(comprobante.CfdiRelacionados.TipoRelacion);
                    if (comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                        foreach (CFDLib.Entities.Cfd33.CfdiRelacionado item in comprobante.CfdiRelacionados.CfdiRelacionado)
                            AddToList(item.UUID);
                }

                // Emisor and Receptor are dereferenced without checks, so both must be set. Their
                // optional names, residence and tax id are skipped only when null; an empty string
                // is still passed to AddToList.
                AddToList(comprobante.Emisor.Rfc);

                if (comprobante.Emisor.Nombre != null)
                    AddToList(comprobante.Emisor.Nombre);

                AddToList(comprobante.Emisor.RegimenFiscal);

                AddToList(comprobante.Receptor.Rfc);

                if (comprobante.Receptor.Nombre != null)
                    AddToList(comprobante.Receptor.Nombre);

                if (comprobante.Receptor.ResidenciaFiscal != null)
                    AddToList(comprobante.Receptor.ResidenciaFiscal);

                if (comprobante.Receptor.NumRegIdTrib != null)
                    AddToList(comprobante.Receptor.NumRegIdTrib);

                // UsoCFDI closes the receiver group and is always added.
                AddToList(comprobante.Receptor.UsoCFDI);

                // Declared once outside the loop and reassigned for each concept that carries
                // third-party data.
                CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros datosTerceros;
                // Conceptos and its Concepto list are iterated without null checks, so every
                // document must carry at least the container and the list.
                foreach (Concepto item in comprobante.Conceptos.Concepto)
                {
                    // Each concept adds its fields in a fixed order: product key, optional id,
                    // quantity, unit key, optional unit, description, unit price, amount, optional
                    // discount, then taxes and nested data.
                    AddToList(item.ClaveProdServ);

                    if (item.NoIdentificacion != null)
                        AddToList(item.NoIdentificacion);

                    // Under a payment-receipt or payroll complement, quantity uses plain ToString.
                    // Otherwise it gets six decimals, e.g. 1 becomes "1.000000" and 2500 becomes
                    // "2,500.000000" and then "2500.000000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        AddToList(item.Cantidad.ToString());
                    else
                        AddToList(item.Cantidad.ToString("N6").Replace(",", ""));

                    // ClaveUnidad and Descripcion are always added; Unidad only when it is not
                    // null.
                    AddToList(item.ClaveUnidad);

                    if (item.Unidad != null)
                        AddToList(item.Unidad);

                    AddToList(item.Descripcion);

                    // Unit price uses the same payment or payroll test as the quantity, so both
                    // switch together between the plain and the six-decimal forms.
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        AddToList(item.ValorUnitario.ToString().Replace(",", ""));
                    else
                        AddToList(item.ValorUnitario.ToString("N6").Replace(",", ""));

                    // Unlike quantity and unit price, the line amount switches to plain ToString
                    // only for payment receipts; payroll documents still pad it to
                    // CantidadDecimales.
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                        AddToList(item.Importe.ToString().Replace(",", ""));
                    else
                        AddToList(item.Importe.ToString(formato).Replace(",", ""));

                    // A line discount is added only when positive, in the CantidadDecimales
                    // format.
                    if (item.Descuento > 0)
                        AddToList(item.Descuento.ToString(formato).Replace(",", ""));

                    // Concept taxes are written only when the type is not "T", Impuestos is set,
                    // and at least one transfer or withholding exists. Within the block, all
                    // transfers come before all withholdings.
                    if ((string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && item.Impuestos != null) && ((item.Impuestos.Traslados != null && (item.Impuestos.Traslados.Traslado.Count > 0)) || (item.Impuestos.Retenciones != null && (item.Impuestos.Retenciones.Retencion.Count > 0))))
                    {
                        if (item.Impuestos.Traslados != null)
                        {
                            foreach (CFDLib.Entities.Cfd33.Traslado trasladoD in item.Impuestos.Traslados.Traslado)
                            {
                                // A zero Base is left out for transfers, while withholding bases
                                // below are always written.
                                if (trasladoD.Base > 0)
                                    AddToList(trasladoD.Base.ToString(formato).Replace(",", ""));

                                AddToList(trasladoD.Impuesto);

                                AddToList(trasladoD.TipoFactor);

                                // The rate is skipped only when it is zero and the factor is
                                // "Exento". For example, Tasa at 0.16 writes "0.160000", while
                                // Exento with rate 0 writes nothing here.
                                if (trasladoD.TasaOCuota > 0 || trasladoD.TipoFactor != "Exento")
                                    AddToList(trasladoD.TasaOCuota.ToString("N6").Replace(",", ""));
                                // The amount needs a positive value or a "Tasa" factor, and is
                                // never written for "Exento". So Tasa with amount 0 writes "0.00"
                                // (at two decimals), while Cuota with amount 0 writes nothing.
                                if (trasladoD.Importe > 0 || trasladoD.TipoFactor == "Tasa")
                                    if (trasladoD.TipoFactor != "Exento")
                                        AddToList(trasladoD.Importe.ToString(formato).Replace(",", ""));
                            }
                        }

                        // Each withholding always adds five fields: base, tax, factor, the
                        // six-decimal rate and the amount, with no zero checks.
                        if (item.Impuestos.Retenciones != null)
                        {
                            foreach (CFDLib.Entities.Cfd33.Retencion retencionD in item.Impuestos.Retenciones.Retencion)
                            {
                                AddToList(retencionD.Base.ToString(formato).Replace(",", ""));
                                AddToList(retencionD.Impuesto);
                                AddToList(retencionD.TipoFactor);
                                AddToList(retencionD.TasaOCuota.ToString("N6").Replace(",", ""));
                                AddToList(retencionD.Importe.ToString(formato).Replace(",", ""));
                            }
                        }



                    }

                    // Customs entries add one field each, the pedimento number, in list order.
                    if (item.InformacionAduanera != null && item.InformacionAduanera.Count > 0)
                    {
                        foreach (CFDLib.Entities.Cfd33.InformacionAduanera infAA in item.InformacionAduanera)
                        {
                            // Each pair of spaces becomes one, so "17  47  3807  7000001" is
                            // written as "17 47 3807 7000001".
                            AddToList(infAA.NumeroPedimento.Replace("  ", " "));
                        }
                    }

                    // Only the property account number is added, and only when CuentaPredial is
                    // not null.
                    if (item.CuentaPredial != null)
                        AddToList(item.CuentaPredial.Numero);

                    // The third-party block adds, in order: version, RFC, name, fiscal address,
                    // customs data, parts' customs data, property account and then its own taxes.
                    // Empty strings are skipped throughout.
                    if (item.ComplementoConcepto != null && item.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        datosTerceros = item.ComplementoConcepto.PorCuentadeTerceros;
                        if (!string.IsNullOrEmpty(datosTerceros.Version))
                            AddToList(datosTerceros.Version);
                        if (!string.IsNullOrEmpty(datosTerceros.RFC))
                            AddToList(datosTerceros.RFC);
                        if (!string.IsNullOrEmpty(datosTerceros.Nombre))
                            AddToList(datosTerceros.Nombre);

                        // Address parts are added one by one, and each empty part is skipped, so
                        // the field count depends on how many parts are filled.
                        if (datosTerceros.InformacionFiscalTercero != null)
                        {
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Calle))
                                AddToList(datosTerceros.InformacionFiscalTercero.Calle);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.NoExterior))
                                AddToList(datosTerceros.InformacionFiscalTercero.NoExterior);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.NoInterior))
                                AddToList(datosTerceros.InformacionFiscalTercero.NoInterior);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Colonia))
                                AddToList(datosTerceros.InformacionFiscalTercero.Colonia);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Localidad))
                                AddToList(datosTerceros.InformacionFiscalTercero.Localidad);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Referencia))
                                AddToList(datosTerceros.InformacionFiscalTercero.Referencia);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Municipio))
                                AddToList(datosTerceros.InformacionFiscalTercero.Municipio);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Estado))
                                AddToList(datosTerceros.InformacionFiscalTercero.Estado);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.Pais))
                                AddToList(datosTerceros.InformacionFiscalTercero.Pais);
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionFiscalTercero.CodigoPostal))
                                AddToList(datosTerceros.InformacionFiscalTercero.CodigoPostal);
                        }

                        if (datosTerceros.InformacionAduanera != null)
                        {
                            if (!string.IsNullOrEmpty(datosTerceros.InformacionAduanera.Numero))
                                AddToList(datosTerceros.InformacionAduanera.Numero);

                            // DateTime.MinValue marks an unset date, and such a date adds no
                            // field; a set date is written as yyyy-MM-dd.
                            if (datosTerceros.InformacionAduanera.Fecha != System.DateTime.MinValue)
                                AddToList(datosTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));

                            if (!string.IsNullOrEmpty(datosTerceros.InformacionAduanera.Aduana))
                                AddToList(datosTerceros.InformacionAduanera.Aduana);
                        }

                        // Parts contribute only their customs entries here, each as number, date
                        // and customs office, with the same emptiness and MinValue checks.
                        if (datosTerceros.Parte != null && datosTerceros.Parte.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte parteT in datosTerceros.Parte)
                            {
                                if (parteT.InformacionAduanera != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera infA in parteT.InformacionAduanera)
                                    {
                                        if (!string.IsNullOrEmpty(infA.Numero))
                                            AddToList(infA.Numero);

                                        if (infA.Fecha != System.DateTime.MinValue)
                                            AddToList(infA.Fecha.ToString("yyyy-MM-dd"));

                                        if (!string.IsNullOrEmpty(infA.Aduana))
                                            AddToList(infA.Aduana);
                                    }
                                }
                            }
                        }

                        // The property account is added only when both the object and its number
                        // are present.
                        if (datosTerceros.CuentaPredial != null && !string.IsNullOrEmpty(datosTerceros.CuentaPredial.Numero))
                            AddToList(datosTerceros.CuentaPredial.Numero);

                        if (datosTerceros.Impuestos != null)
                        {
                            if (datosTerceros.Impuestos.Retenciones != null)
                            {
                                // Withholdings come before transfers in this block, the reverse of
                                // the concept tax order above.
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retenTer in datosTerceros.Impuestos.Retenciones)
                                {
                                    // Enum.GetName turns the numeric tax value into the member
                                    // name of enumImpuestoRetencion, and that name becomes the
                                    // field; a value with no matching member yields null.
                                    AddToList(Enum.GetName(typeof(CFDLib.Enumerations.enumImpuestoRetencion), retenTer.Impuesto));
                                    AddToList(retenTer.Importe.ToString(formato).Replace(",", ""));
                                }
                            }

                            if (datosTerceros.Impuestos.Traslados != null)
                            {
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado trasladoT in datosTerceros.Impuestos.Traslados)
                                {
                                    if (!string.IsNullOrEmpty(trasladoT.Impuesto))
                                        AddToList(trasladoT.Impuesto);
                                    // The transfer rate here is padded to CantidadDecimales, not
                                    // six decimals, and both rate and amount are skipped when they
                                    // are zero.
                                    if (trasladoT.Tasa > 0)
                                        AddToList(trasladoT.Tasa.ToString(formato).Replace(",", ""));
                                    if (trasladoT.Importe > 0)
                                        AddToList(trasladoT.Importe.ToString(formato).Replace(",", ""));
                                }
                            }
                        }
                    }

                    // Each part adds its product key, optional id, quantity, optional unit and
                    // description, then a unit price and amount only when positive, then its
                    // pedimento numbers.
                    if (item.Parte != null && item.Parte.Count > 0)
                    {
                        foreach (CFDLib.Entities.Cfd33.Parte parteno in item.Parte)
                        {
                            AddToList(parteno.ClaveProdServ);
                            if (parteno.NoIdentificacion != null)
                                AddToList(parteno.NoIdentificacion);
                            // Part quantities use six decimals with the group separator removed,
                            // like the other quantities.
                            AddToList(parteno.Cantidad.ToString("N6").Replace(",", ""));
                            if (parteno.Unidad != null)
                                AddToList(parteno.Unidad);

                            AddToList(parteno.Descripcion);

                            // A zero unit price or amount on a part adds no field, unlike the
                            // concept level, where the amount is always written.
                            if (parteno.ValorUnitario > 0)
                                AddToList(parteno.ValorUnitario.ToString(formato).Replace(",", ""));
                            if (parteno.Importe > 0)
                                AddToList(parteno.Importe.ToString(formato).Replace(",", ""));

                            // Part pedimento numbers get the same double-space reduction as the
                            // concept-level ones.
                            if (parteno.InformacionAduanera != null && parteno.InformacionAduanera.Count > 0)
                                foreach (CFDLib.Entities.Cfd33.InformacionAduanera infPA in parteno.InformacionAduanera)
                                {
                                    AddToList(infPA.NumeroPedimento.Replace("  ", " "));
                                }
                        }
                    }

                }

                // The global tax block has the same entry rule as the concept taxes, but it also
                // checks the inner lists for null. Here withholdings are written before transfers.
                if ((string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && comprobante.Impuestos != null) && ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)))
                {


                    // Global withholdings write only tax and amount; there is no base, factor or
                    // rate at this level.
                    if (comprobante.Impuestos.Retenciones != null)
                    {
                        foreach (CFDLib.Entities.Cfd33.Retencion retenG in comprobante.Impuestos.Retenciones.Retencion)
                        {
                            AddToList(retenG.Impuesto);
                            AddToList(retenG.Importe.ToString(formato).Replace(",", ""));
                        }
                    }

                    // The withholding total comes after all withholding entries and is left out
                    // when it is zero.
                    if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                        AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(formato).Replace(",", ""));

                    // Global transfers write tax, factor, the rate unless it is zero with
                    // "Exento", and then the amount. The amount is always written here, even when
                    // it is zero.
                    if (comprobante.Impuestos.Traslados != null)
                    {
                        foreach (CFDLib.Entities.Cfd33.Traslado trasladoG in comprobante.Impuestos.Traslados.Traslado)
                        {
                            AddToList(trasladoG.Impuesto);

                            AddToList(trasladoG.TipoFactor);

                            if (trasladoG.TasaOCuota > 0 || trasladoG.TipoFactor != "Exento")
                                AddToList(trasladoG.TasaOCuota.ToString("N6").Replace(",", ""));

                            AddToList(trasladoG.Importe.ToString(formato).Replace(",", ""));
                        }
                    }
                    // The transfer total is added whenever the transfer list has entries, even
                    // when the total is zero.
                    if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        AddToList(comprobante.Impuestos.TotalImpuestosTraslados.ToString(formato).Replace(",", ""));
                }

                // The local-tax totals are recomputed from the entries before any field is added,
                // and the recomputed values are written back onto the comprobante, so the caller's
                // object is changed.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    // Resetting to zero means any total the caller supplied is discarded. Only
                    // entries with a name and a positive amount count: amounts 10 and 5 give 15,
                    // and a named entry of 0 is ignored.
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0;

                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                    {
                        foreach (CFDLib.Entities.RetencionLocalEntity retenLocal in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                        {
                            if (!string.IsNullOrEmpty(retenLocal.ImpLocRetenido) && retenLocal.Importe > 0)
                            {
                                comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones += retenLocal.Importe;
                            }
                        }
                    }

                    // Transferred local taxes are summed under the same rule as withholdings.
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0;

                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                    {
                        foreach (CFDLib.Entities.TrasladoLocalEntity tLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                        {
                            if (!string.IsNullOrEmpty(tLocal.ImpLocTrasladado) && tLocal.Importe > 0)
                            {
                                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados += tLocal.Importe;
                            }
                        }
                    }

                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null ||
                        comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                    {
                        // Fields run in this order: version, withholding total, transfer total,
                        // each counted withholding, then each counted transfer. Totals, rates and
                        // amounts use two decimals regardless of CantidadDecimales.
                        AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));

                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));

                        // The same name-and-positive-amount filter used for the totals picks the
                        // entries written here, so the listed entries always add up to the totals
                        // above.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            foreach (CFDLib.Entities.RetencionLocalEntity retenLocal in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                if (!string.IsNullOrEmpty(retenLocal.ImpLocRetenido) && retenLocal.Importe > 0)
                                {
                                    AddToList(retenLocal.ImpLocRetenido);
                                    // Each local entry adds three fields: name, rate and amount,
                                    // with the rate and amount at two decimals, e.g. a 3 percent
                                    // rate gives "3.00".
                                    AddToList(retenLocal.TasadeRetencion.ToString("N2").Replace(",", ""));
                                    AddToList(retenLocal.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }

                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (CFDLib.Entities.TrasladoLocalEntity tLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                if (!string.IsNullOrEmpty(tLocal.ImpLocTrasladado) && tLocal.Importe > 0)
                                {
                                    AddToList(tLocal.ImpLocTrasladado);
                                    AddToList(tLocal.TasadeTraslado.ToString("N2").Replace(",", ""));
                                    AddToList(tLocal.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                    }
                }

                // The retail complement is written only when it exists and its total amount is
                // nonzero.
                if (comprobante.ComplementoDetallista != null && comprobante.ComplementoDetallista.amountTotalAmount != 0 && comprobante.ComplementoDetallista.amountTotalAmount != 0)
                {
                    CFDLib.Entities.Cfd33.ComplementoDetallista detallista = comprobante.ComplementoDetallista;
                    if (!string.IsNullOrEmpty(detallista.documentStructureVersion))
                        AddToList(detallista.documentStructureVersion);
                    if (!string.IsNullOrEmpty(detallista.referenceIdentification))
                        AddToList(detallista.referenceIdentification);
                    // referenceDate is always written as yyyy-MM-dd, while the string fields
                    // around it are skipped when empty.
                    AddToList(detallista.referenceDate.ToString("yyyy-MM-dd"));
                    if (!string.IsNullOrEmpty(detallista.glnBuyer))
                        AddToList(detallista.glnBuyer);
                    if (!string.IsNullOrEmpty(detallista.glnOfSeller))
                        AddToList(detallista.glnOfSeller);
                    if (!string.IsNullOrEmpty(detallista.alternatePartyIdentification))
                        AddToList(detallista.alternatePartyIdentification);
                    // The total amount and the allowance-charge amount are both always written
                    // inside this block, padded to CantidadDecimales.
                    AddToList(detallista.amountTotalAmount.ToString(formato).Replace(",", ""));
                    if (!string.IsNullOrEmpty(detallista.specialServicesTypeOfTotalAllowanceCharge))
                        AddToList(detallista.specialServicesTypeOfTotalAllowanceCharge);
                    AddToList(detallista.amountOfTotalAllowanceCharge.ToString(formato).Replace(",", ""));
                }

                //Complemento de recepcion de pagos
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    // The payment block runs only when at least one Pago exists. It writes the
                    // version once, then, for each Pago, its own fields, its related documents and
                    // its taxes.
                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        AddToList(comprobante.Complemento.RecepcionPagos.Version);
                    // Every value in a Pago is a string and is skipped when empty. Numeric strings
                    // are parsed before formatting, so a value that cannot be parsed throws a
                    // FormatException, which ends the whole call.
                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago recepciones in comprobante.Complemento.RecepcionPagos.Pagos)
                    {

                        if (!string.IsNullOrEmpty(recepciones.FechaPago))
                            AddToList(recepciones.FechaPago);

                        if (!string.IsNullOrEmpty(recepciones.FormaDePagoP))
                            AddToList(recepciones.FormaDePagoP);

                        if (!string.IsNullOrEmpty(recepciones.MonedaP))
                            AddToList(recepciones.MonedaP);

                        // The exchange rate is parsed with Convert.ToDecimal, which uses the
                        // current culture, and then written with six decimals, e.g. "18.5" becomes
                        // "18.500000".
                        if (!string.IsNullOrEmpty(recepciones.TipoCambioP))
                            AddToList(Convert.ToDecimal(recepciones.TipoCambioP).ToString("N6").Replace(",", "").Trim());

                        // The amount is parsed and padded to CantidadDecimales, e.g. "1500" with
                        // two decimals becomes "1,500.00" and then "1500.00".
                        if (!string.IsNullOrEmpty(recepciones.Monto))
                            AddToList(Convert.ToDecimal(recepciones.Monto).ToString(formato).Replace(",", "").Trim());

                        if (!string.IsNullOrEmpty(recepciones.NumOperacion))
                            AddToList(recepciones.NumOperacion);

                        if (!string.IsNullOrEmpty(recepciones.RfcEmisorCtaOrd))
                            AddToList(recepciones.RfcEmisorCtaOrd);

                        if (!string.IsNullOrEmpty(recepciones.NomBancoOrdExt))
                            AddToList(recepciones.NomBancoOrdExt);

                        if (!string.IsNullOrEmpty(recepciones.CtaOrdenante))
                            AddToList(recepciones.CtaOrdenante);

                        if (!string.IsNullOrEmpty(recepciones.RfcEmisorCtaBen))
                            AddToList(recepciones.RfcEmisorCtaBen);

                        if (!string.IsNullOrEmpty(recepciones.CtaBeneficiario))
                            AddToList(recepciones.CtaBeneficiario);

                        if (!string.IsNullOrEmpty(recepciones.TipoCadPago))
                            AddToList(recepciones.TipoCadPago);

                        if (!string.IsNullOrEmpty(recepciones.CertPago))
                            AddToList(recepciones.CertPago);

                        if (!string.IsNullOrEmpty(recepciones.CadPago))
                            AddToList(recepciones.CadPago);

                        if (!string.IsNullOrEmpty(recepciones.SelloPago))
                            AddToList(recepciones.SelloPago);

                        // Related documents add id, serie, folio, currency, rate, method,
                        // installment number and the three balances, in that order and only when
                        // present.
                        if (recepciones.Documentos != null)
                        {
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado docTR in recepciones.Documentos)
                            {

                                if (!string.IsNullOrEmpty(docTR.IdDocumento))
                                    AddToList(docTR.IdDocumento);
                                if (!string.IsNullOrEmpty(docTR.Serie))
                                    AddToList(docTR.Serie);
                                if (!string.IsNullOrEmpty(docTR.Folio))
                                    AddToList(docTR.Folio);
                                if (!string.IsNullOrEmpty(docTR.MonedaDR))
                                    AddToList(docTR.MonedaDR);
                                // The document exchange rate uses six decimals, as the payment
                                // rate does.
                                if (!string.IsNullOrEmpty(docTR.TipoCambioDR))
                                    AddToList(Convert.ToDecimal(docTR.TipoCambioDR).ToString("N6").Replace(",", "").Trim());

                                if (!string.IsNullOrEmpty(docTR.MetodoDePagoDR))
                                    AddToList(docTR.MetodoDePagoDR);

                                if (!string.IsNullOrEmpty(docTR.NumParcialidad))
                                    AddToList(docTR.NumParcialidad);

                                // Prior balance, amount paid and remaining balance are parsed and
                                // padded to CantidadDecimales, e.g. "250" becomes "250.00" at two
                                // decimals.
                                if (!string.IsNullOrEmpty(docTR.ImpSaldoAnt))
                                    AddToList(Convert.ToDecimal(docTR.ImpSaldoAnt).ToString(formato).Replace(",", "").Trim());

                                if (!string.IsNullOrEmpty(docTR.ImpPagado))
                                    AddToList(Convert.ToDecimal(docTR.ImpPagado).ToString(formato).Replace(",", "").Trim());

                                if (!string.IsNullOrEmpty(docTR.ImpSaldoInsoluto))
                                    AddToList(Convert.ToDecimal(docTR.ImpSaldoInsoluto).ToString(formato).Replace(",", "").Trim());

                            }
                        }


                        // Each tax group writes its two total strings as given, without parsing,
                        // then its withholdings and its transfers.
                        if (recepciones.Impuestos != null)
                        {
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos impPG in recepciones.Impuestos)
                            {

                                // Unlike the other numeric strings in this block, the totals are
                                // not reformatted, so their written form is exactly the stored
                                // text.
                                if (!string.IsNullOrEmpty(impPG.TotalImpuestosRetenidos))
                                    AddToList(impPG.TotalImpuestosRetenidos);

                                if (!string.IsNullOrEmpty(impPG.TotalImpuestosTrasladados))
                                    AddToList(impPG.TotalImpuestosTrasladados);


                                if (impPG.Retenciones != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retRG in impPG.Retenciones)
                                    {
                                        if (!string.IsNullOrEmpty(retRG.Impuesto))
                                            AddToList(retRG.Impuesto);

                                        // Payment withholdings and transfers write an amount only
                                        // when it is positive; transfer rates use six decimals.
                                        if (retRG.Importe > 0)
                                            AddToList(retRG.Importe.ToString(formato).Replace(",", "").Trim());
                                    }
                                }
                                if (impPG.Traslados != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traRG in impPG.Traslados)
                                    {
                                        if (!string.IsNullOrEmpty(traRG.Impuesto))
                                            AddToList(traRG.Impuesto);

                                        if (!string.IsNullOrEmpty(traRG.TipoFactor))
                                            AddToList(traRG.TipoFactor);

                                        if (traRG.TasaOCuota > 0)
                                            AddToList(traRG.TasaOCuota.ToString("N6").Replace(",", "").Trim());

                                        if (traRG.Importe > 0)
                                            AddToList(traRG.Importe.ToString(formato).Replace(",", "").Trim());
                                    }
                                }
                            }
                        }

                    }
                }

                // The foreign-trade complement can hold several entries, and each one writes its
                // header, issuer, owner, receiver, recipient and goods in turn.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null)
                {
                    RegexOptions options = RegexOptions.None;
                    // Matches runs of two or more spaces, so after trimming, "Av.   Reforma "
                    // becomes "Av. Reforma". It is applied to address parts and the recipient
                    // name, but not to postal codes.
                    Regex regex = new Regex("[ ]{2,}", options);

                    // Emisor, Receptor, Destinatario, their Domicilio objects, Mercancias and each
                    // DescripcionesEspecificas list are used without null checks, so they must all
                    // be present or a NullReferenceException ends the call.
                    foreach (CLS_ComercioExteriorEntity cExteriorCons in comprobante.Complemento.ComercioExterior)
                    {
                        if (!string.IsNullOrEmpty(cExteriorCons.Version))
                            AddToList(cExteriorCons.Version);

                        if (!string.IsNullOrEmpty(cExteriorCons.MotivoTraslado))
                            AddToList(cExteriorCons.MotivoTraslado);

                        if (!string.IsNullOrEmpty(cExteriorCons.TipoOperacion))
                            AddToList(cExteriorCons.TipoOperacion);
                        if (!string.IsNullOrEmpty(cExteriorCons.ClaveDePedimento))
                            AddToList(cExteriorCons.ClaveDePedimento);
                        // CertificadoOrigen and Subdivision are nullable and are written with
                        // their plain ToString only when they have a value.
                        if (cExteriorCons.CertificadoOrigen.HasValue)
                            AddToList(cExteriorCons.CertificadoOrigen.ToString());
                        if (!string.IsNullOrEmpty(cExteriorCons.NumCertificadoOrigen))
                            AddToList(cExteriorCons.NumCertificadoOrigen);
                        if (!string.IsNullOrEmpty(cExteriorCons.NumeroExportadorConfiable))
                            AddToList(cExteriorCons.NumeroExportadorConfiable);
                        if (!string.IsNullOrEmpty(cExteriorCons.Incoterm))
                            AddToList(cExteriorCons.Incoterm);
                        if (cExteriorCons.Subdivision.HasValue)
                            AddToList(cExteriorCons.Subdivision.ToString());
                        if (!string.IsNullOrEmpty(cExteriorCons.Observaciones))
                            AddToList(cExteriorCons.Observaciones);
                        // TipoCambioUSD is written with plain ToString when nonzero, while
                        // TotalUSD is always written with two decimals and commas removed.
                        if (cExteriorCons.TipoCambioUSD != 0)
                            AddToList(cExteriorCons.TipoCambioUSD.ToString());
                        AddToList(cExteriorCons.TotalUSD.ToString("N2").Replace(",", "").Trim());

                        // The issuer CURP comes before the issuer address parts.
                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Curp))
                            AddToList(cExteriorCons.Emisor.Curp);

                        // Each issuer address part is trimmed, has its repeated spaces collapsed,
                        // and is skipped when empty.
                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Calle))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Calle.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.NumeroExterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.NumeroInterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Colonia))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Colonia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Localidad))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Localidad.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Referencia))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Referencia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Municipio))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Municipio.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Estado))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Estado.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.Pais))
                            AddToList(regex.Replace(cExteriorCons.Emisor.Domicilio.Pais.Trim(), " "));

                        // Postal codes are written as stored, without trimming or collapsing
                        // spaces.
                        if (!string.IsNullOrEmpty(cExteriorCons.Emisor.Domicilio.CodigoPostal))
                            AddToList(cExteriorCons.Emisor.Domicilio.CodigoPostal);

                        // Owner data is considered only when Propietario is set and its tax id is
                        // not the empty string; each owner field is still skipped when empty.
                        if (cExteriorCons.Propietario != null && (cExteriorCons.Propietario.PropietarioNumRegIdTrib != ""))
                        {
                            if (!string.IsNullOrEmpty(cExteriorCons.Propietario.PropietarioNumRegIdTrib))
                                AddToList(cExteriorCons.Propietario.PropietarioNumRegIdTrib);

                            if (!string.IsNullOrEmpty(cExteriorCons.Propietario.ResidenciaFiscal))
                                AddToList(cExteriorCons.Propietario.ResidenciaFiscal);
                        }


                        // The receiver writes its tax id and address, with the same space handling
                        // as the issuer.
                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.NumRegIdTrib))
                            AddToList(cExteriorCons.Receptor.NumRegIdTrib);

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Calle))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Calle.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.NumeroExterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.NumeroInterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Colonia))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Colonia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Localidad))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Localidad.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Referencia))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Referencia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Municipio))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Municipio.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Estado))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Estado.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.Pais))
                            AddToList(regex.Replace(cExteriorCons.Receptor.Domicilio.Pais.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Receptor.Domicilio.CodigoPostal))
                            AddToList(cExteriorCons.Receptor.Domicilio.CodigoPostal);

                        // The recipient writes its tax id, then its name with repeated spaces
                        // collapsed, then its address.
                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.NumRegIdTrib))
                            AddToList(cExteriorCons.Destinatario.NumRegIdTrib);

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Nombre))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Nombre.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Calle))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Calle.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.NumeroExterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.NumeroInterior.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Colonia))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Colonia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Localidad))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Localidad.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Referencia))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Referencia.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Municipio))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Municipio.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Estado))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Estado.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.Pais))
                            AddToList(regex.Replace(cExteriorCons.Destinatario.Domicilio.Pais.Trim(), " "));

                        if (!string.IsNullOrEmpty(cExteriorCons.Destinatario.Domicilio.CodigoPostal))
                            AddToList(cExteriorCons.Destinatario.Domicilio.CodigoPostal);

                        // Each good writes its optional id, tariff code, customs quantity, customs
                        // unit and customs unit value, then its dollar value, then its specific
                        // descriptions.
                        foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia mercanciaCons in cExteriorCons.Mercancias)
                        {
                            if (!string.IsNullOrEmpty(mercanciaCons.NoIdentificacion))
                                AddToList(mercanciaCons.NoIdentificacion);
                            if (!string.IsNullOrEmpty(mercanciaCons.FraccionArancelaria))
                                AddToList(mercanciaCons.FraccionArancelaria);
                            // Zero customs quantity or unit value adds no field; nonzero values
                            // use plain ToString, and commas are stripped from the quantity only.
                            if (mercanciaCons.CantidadAduana != 0)
                                AddToList(mercanciaCons.CantidadAduana.ToString().Replace(",", "").Trim());
                            if (!string.IsNullOrEmpty(mercanciaCons.UnidadAduana))
                                AddToList(mercanciaCons.UnidadAduana);
                            if (mercanciaCons.ValorUnitarioAduana != 0)
                                AddToList(mercanciaCons.ValorUnitarioAduana.ToString());

                            // ValorDolares is always written, at two decimals.
                            AddToList(mercanciaCons.ValorDolares.ToString("N2").Replace(",", "").Trim());


                            // Each specific description adds brand, model, submodel and serial
                            // number, each skipped when empty.
                            foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica descEsCons in mercanciaCons.DescripcionesEspecificas)
                            {
                                if (!string.IsNullOrEmpty(descEsCons.Marca))
                                    AddToList(descEsCons.Marca);
                                if (!string.IsNullOrEmpty(descEsCons.Modelo))
                                    AddToList(descEsCons.Modelo);
                                if (!string.IsNullOrEmpty(descEsCons.SubModelo))
                                    AddToList(descEsCons.SubModelo);
                                if (!string.IsNullOrEmpty(descEsCons.NumeroSerie))
                                    AddToList(descEsCons.NumeroSerie);
                            }
                        }
                    }
                }

                // Each INE entry writes version, process type, committee type and a nonzero
                // accounting id, then its entities, each followed by their nonzero accounting ids.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity ineConstruccion in comprobante.Complemento.INEConstruccion)
                    {
                        if (!string.IsNullOrEmpty(ineConstruccion.Version))
                            AddToList(ineConstruccion.Version);
                        if (!string.IsNullOrEmpty(ineConstruccion.TipoProceso))
                            AddToList(ineConstruccion.TipoProceso);
                        if (!string.IsNullOrEmpty(ineConstruccion.TipoComite))
                            AddToList(ineConstruccion.TipoComite);
                        // An accounting id of 0 counts as absent at both levels.
                        if (ineConstruccion.IdContabilidad != 0)
                            AddToList(ineConstruccion.IdContabilidad.ToString());

                        // Entidad and each Contabilidad list are iterated without null checks, so
                        // they must be present for every entry.
                        foreach (CLS_Entidad ceINECons in ineConstruccion.Entidad)
                        {
                            if (!string.IsNullOrEmpty(ceINECons.ClaveEntidad))
                                AddToList(ceINECons.ClaveEntidad);
                            if (!string.IsNullOrEmpty(ceINECons.Ambito))
                                AddToList(ceINECons.Ambito);

                            foreach (CLS_Contabilidad conContabiliCons in ceINECons.Contabilidad)
                            {
                                if (conContabiliCons.IdContabilidad != 0)
                                    AddToList(conContabiliCons.IdContabilidad.ToString());
                            }
                        }
                    }
                }

                // Runs while _fields is still being filled, so any field it adds sits after the
                // INE fields and before the payroll fields; configuracion is used only by this
                // call.
                GeneraCadena_CartaPorte20(comprobante, CantidadDecimales, configuracion);

                // Each payroll entry writes its header, issuer, receiver, perceptions, deductions,
                // other payments and disabilities in that order.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity nomina in comprobante.Complemento.NominaEntity12)
                    {
                        // Version, payroll type and the three dates are always written; dates use
                        // yyyy-MM-dd.
                        AddToList(nomina.Version);
                        AddToList(nomina.TipoNomina);
                        AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                        // Days paid use three decimals, e.g. 15 becomes "15.000" and 15.5 becomes
                        // "15.500".
                        AddToList(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));

                        // Total perceptions and total deductions are written only when nonzero.
                        if (nomina.TotalPercepciones != 0)
                            AddToList(nomina.TotalPercepciones.ToString(formato).Replace(",", ""));

                        if (nomina.TotalDeducciones != 0)
                            AddToList(nomina.TotalDeducciones.ToString(formato).Replace(",", ""));

                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                        {
                            // The total of other payments is written when nonzero, or, as the
                            // single exception, when it is zero and the list holds exactly one
                            // entry of type "002". For example, with two decimals that case writes
                            // "0.00", while two entries with a zero total write nothing.
                            if (nomina.TotalOtrosPagos != 0)
                                AddToList(nomina.TotalOtrosPagos.ToString(formato).Replace(",", ""));
                            else if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == 0)
                                AddToList(nomina.TotalOtrosPagos.ToString(formato).Replace(",", ""));
                        }

                        // nomina.Emisor is dereferenced without a null check, so every payroll
                        // entry needs an issuer object.
                        if (!string.IsNullOrEmpty(nomina.Emisor.Curp))
                            AddToList(nomina.Emisor.Curp);

                        if (!string.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                            AddToList(nomina.Emisor.RegistroPatronal);

                        if (!string.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                            AddToList(nomina.Emisor.RfcPatronOrigen);

                        // When EntidadSNCF is set, its resource origin is written if present and
                        // its own-resource amount is always written.
                        if (nomina.Emisor.EntidadSNCF != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Emisor.EntidadSNCF.OrigenRecurso))
                                AddToList(nomina.Emisor.EntidadSNCF.OrigenRecurso);
                            AddToList(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(formato).Replace(",", ""));
                        }

                        // Receiver strings are skipped when empty; FechaInicioRelLaboral at
                        // DateTime.MinValue counts as unset.
                        if (nomina.Receptor != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Receptor.Curp))
                                AddToList(nomina.Receptor.Curp);

                            if (!string.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                                AddToList(nomina.Receptor.NumSeguridadSocial);

                            if (nomina.Receptor.FechaInicioRelLaboral != System.DateTime.MinValue)
                                AddToList(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));

                            if (!string.IsNullOrEmpty(nomina.Receptor.Antigüedad))
                                AddToList(nomina.Receptor.Antigüedad.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoContrato))
                                AddToList(nomina.Receptor.TipoContrato.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                                AddToList(nomina.Receptor.Sindicalizado.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                                AddToList(nomina.Receptor.TipoJornada);

                            // TipoRegimen is always written, whatever its value, because it is not
                            // covered by an emptiness check.
                            AddToList(nomina.Receptor.TipoRegimen.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.NumEmpleado))
                                AddToList(nomina.Receptor.NumEmpleado);

                            if (!string.IsNullOrEmpty(nomina.Receptor.Departamento))
                                AddToList(nomina.Receptor.Departamento);

                            if (!string.IsNullOrEmpty(nomina.Receptor.Puesto))
                                AddToList(nomina.Receptor.Puesto);

                            if (!string.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                                AddToList(nomina.Receptor.RiesgoPuesto.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.PeriodicidadPago))
                                AddToList(nomina.Receptor.PeriodicidadPago);

                            if (!string.IsNullOrEmpty(nomina.Receptor.Banco))
                                AddToList(nomina.Receptor.Banco.ToString());

                            if (!string.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                                AddToList(nomina.Receptor.CuentaBancaria.ToString());

                            // Both salary figures are written only when nonzero, padded to
                            // CantidadDecimales.
                            if (nomina.Receptor.SalarioBaseCotApor != 0)
                                AddToList(nomina.Receptor.SalarioBaseCotApor.ToString(formato).Replace(",", ""));

                            if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                                AddToList(nomina.Receptor.SalarioDiarioIntegrado.ToString(formato).Replace(",", ""));

                            // ClaveEntFed is always written with plain ToString.
                            AddToList(nomina.Receptor.ClaveEntFed.ToString());

                            // Each subcontracting entry writes the RFC and the time percentage,
                            // the percentage padded to CantidadDecimales, e.g. 50 becomes "50.00".
                            if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity subCo in nomina.Receptor.SubContrataciones)
                                {
                                    AddToList(subCo.RfcLabora.ToString());
                                    AddToList(subCo.PorcentajeTiempo.ToString(formato).Replace(",", ""));
                                }
                            }
                        }

                        // Perceptions write three optional totals, then the taxed and exempt
                        // totals, which are always written, then each perception and its nested
                        // data.
                        if (nomina.Percepciones != null)
                        {
                            if (nomina.Percepciones.TotalSueldos != 0)
                                AddToList(nomina.Percepciones.TotalSueldos.ToString(formato).Replace(",", ""));

                            if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                                AddToList(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(formato).Replace(",", ""));

                            if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                                AddToList(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(formato).Replace(",", ""));

                            // Taxed and exempt totals are written even when they are zero, unlike
                            // the three totals above them.
                            AddToList(nomina.Percepciones.TotalGravado.ToString(formato).Replace(",", ""));
                            AddToList(nomina.Percepciones.TotalExento.ToString(formato).Replace(",", ""));

                            // Each perception writes type, key and concept when present, then both
                            // amounts, then stock-option values and overtime entries when present.
                            if (nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity percepcion in nomina.Percepciones.Percepciones)
                                {
                                    if (!string.IsNullOrEmpty(percepcion.TipoPercepcion))
                                        AddToList(percepcion.TipoPercepcion);
                                    if (!string.IsNullOrEmpty(percepcion.Clave))
                                        AddToList(percepcion.Clave);
                                    if (!string.IsNullOrEmpty(percepcion.Concepto))
                                        AddToList(percepcion.Concepto);

                                    AddToList(percepcion.ImporteGravado.ToString(formato).Replace(",", ""));
                                    AddToList(percepcion.ImporteExento.ToString(formato).Replace(",", ""));

                                    // For stock options, market value and grant price are both
                                    // always written when the object exists.
                                    if (percepcion.AccionesOTitulos != null)
                                    {
                                        AddToList(percepcion.AccionesOTitulos.ValorMercado.ToString(formato).Replace(",", ""));
                                        AddToList(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(formato).Replace(",", ""));
                                    }

                                    // Each overtime entry writes days, hour type, hours and amount
                                    // paid; days and hours use plain ToString with commas removed.
                                    if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity hExtra in percepcion.HorasExtra)
                                        {
                                            AddToList(hExtra.Dias.ToString().Replace(",", ""));
                                            AddToList(hExtra.TipoHoras.ToString());
                                            AddToList(hExtra.HorasExtra.ToString().Replace(",", ""));
                                            AddToList(hExtra.ImportePagado.ToString(formato).Replace(",", ""));
                                        }
                                    }
                                }
                            }

                            // Retirement data writes three totals only when nonzero, then both
                            // income amounts always.
                            if (nomina.Percepciones.JubilacionPensionRetiro != null)
                            {
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(formato).Replace(",", ""));

                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(formato).Replace(",", ""));

                                if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(formato).Replace(",", ""));

                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(formato).Replace(",", ""));
                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(formato).Replace(",", ""));
                            }

                            // Severance data always writes all five values; years of service use
                            // plain ToString.
                            if (nomina.Percepciones.SeparacionIndemnizacion != null)
                            {
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(formato).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(formato).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(formato).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(formato).Replace(",", ""));
                            }
                        }

                        // Deductions write the other-deductions and withheld-tax totals when
                        // nonzero, then each deduction.
                        if (nomina.Deducciones != null)
                        {
                            if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                                AddToList(nomina.Deducciones.TotalOtrasDeducciones.ToString(formato).Replace(",", ""));

                            if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                                AddToList(nomina.Deducciones.TotalImpuestosRetenidos.ToString(formato).Replace(",", ""));

                            if (nomina.Deducciones.Deducciones != null)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity deducciones in nomina.Deducciones.Deducciones)
                                {
                                    // TipoDeduccion is always written and the amount is always
                                    // written, while key and concept are skipped when empty.
                                    AddToList(deducciones.TipoDeduccion.ToString());
                                    if (!string.IsNullOrEmpty(deducciones.Clave))
                                        AddToList(deducciones.Clave);
                                    if (!string.IsNullOrEmpty(deducciones.Concepto))
                                        AddToList(deducciones.Concepto);

                                    AddToList(deducciones.Importe.ToString(formato).Replace(",", ""));
                                }
                            }
                        }

                        // Each other payment writes type, key, concept and amount with no
                        // emptiness checks, then its subsidy and balance-compensation data when
                        // present.
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity otrosPagos in nomina.OtrosPagos)
                            {
                                AddToList(otrosPagos.TipoOtroPago);
                                AddToList(otrosPagos.Clave);
                                AddToList(otrosPagos.Concepto);
                                AddToList(otrosPagos.Importe.ToString(formato).Replace(",", ""));

                                if (otrosPagos.SubsidioAlEmpleo != null)
                                    AddToList(otrosPagos.SubsidioAlEmpleo.SubsidioCausado.ToString(formato).Replace(",", ""));

                                // Balance compensation writes the balance, the year as plain text
                                // and the remainder.
                                if (otrosPagos.CompensacionSaldosAFavor != null)
                                {
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.SaldoAFavor.ToString(formato).Replace(",", ""));
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                    AddToList(otrosPagos.CompensacionSaldosAFavor.RemanenteSalFav.ToString(formato).Replace(",", ""));
                                }
                            }
                        }

                        // Each disability writes days, type and amount, with the amount padded to
                        // CantidadDecimales.
                        if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity incapacidad in nomina.Incapacidades)
                            {
                                AddToList(incapacidad.DiasIncapacidad.ToString().Replace(",", ""));
                                AddToList(incapacidad.TipoIncapacidad.ToString());
                                AddToList(incapacidad.ImporteMonetario.ToString(formato).Replace(",", ""));
                            }
                        }
                    }
                }

                // The notary complement writes version, properties, operation, notary, seller and
                // buyer data in that order.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    NotariosPublicosEntity notariosEN = comprobante.Complemento.NotariosPublicos;
                    if (!string.IsNullOrEmpty(notariosEN.Version))
                        AddToList(notariosEN.Version);

                    // Property fields are passed to AddToList without emptiness checks, unlike
                    // most other blocks, so AddToList's own handling of empty or null values
                    // decides whether they appear.
                    if (notariosEN.DescInmuebles != null)
                    {
                        foreach (DescInmueble dInmu in notariosEN.DescInmuebles)
                        {
                            AddToList(dInmu.TipoInmueble);
                            AddToList(dInmu.Calle);
                            AddToList(dInmu.NoExterior);
                            AddToList(dInmu.NoInterior);
                            AddToList(dInmu.Colonia);
                            AddToList(dInmu.Localidad);
                            AddToList(dInmu.Referencia);
                            AddToList(dInmu.Municipio);
                            AddToList(dInmu.Estado);
                            AddToList(dInmu.Pais);
                            AddToList(dInmu.CodigoPostal);
                        }
                    }

                    // The operation block writes the instrument number through Convert.ToString,
                    // the date as yyyy-MM-dd, and three amounts padded to CantidadDecimales.
                    if (notariosEN.DatosOeracion != null)
                    {
                        AddToList(Convert.ToString(notariosEN.DatosOeracion.NumInstrumentoNotarial));
                        AddToList(notariosEN.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        AddToList(notariosEN.DatosOeracion.MontoOperacion.ToString(formato).Replace(",", ""));
                        AddToList(notariosEN.DatosOeracion.Subtotal.ToString(formato).Replace(",", ""));
                        AddToList(notariosEN.DatosOeracion.IVA.ToString(formato).Replace(",", ""));
                    }

                    // Notary data writes CURP, number, federal entity and adscription, all without
                    // checks.
                    if (notariosEN.DatosNotario != null)
                    {
                        AddToList(notariosEN.DatosNotario.CURP);
                        AddToList(Convert.ToString(notariosEN.DatosNotario.NumNotaria));
                        AddToList(notariosEN.DatosNotario.EntidadFederativa);
                        AddToList(notariosEN.DatosNotario.Adscripcion);
                    }
                    // Seller data writes the co-ownership flag, then the single seller if present,
                    // then each co-owner with their percentage.
                    if (notariosEN.DatosEnajenante != null)
                    {
                        AddToList(notariosEN.DatosEnajenante.CoproSocConyugalE);
                        if (notariosEN.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            AddToList(notariosEN.DatosEnajenante.DatosUnEnajenante.Nombre);
                            AddToList(notariosEN.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            AddToList(notariosEN.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            AddToList(notariosEN.DatosEnajenante.DatosUnEnajenante.RFC);
                            AddToList(notariosEN.DatosEnajenante.DatosUnEnajenante.CURP);
                        }
                        if (notariosEN.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach (DatosEnajenanteCopSC docs in notariosEN.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                AddToList(docs.Nombre);
                                AddToList(docs.ApellidoPaterno);
                                AddToList(docs.ApellidoMaterno);
                                AddToList(docs.RFC);
                                AddToList(docs.CURP);
                                // The percentage uses the money pattern, so 50 with two decimals
                                // becomes "50.00".
                                AddToList(docs.Porcentaje.ToString(formato).Replace(",", ""));
                            }
                        }
                    }
                    // Buyer data mirrors the seller block field for field.
                    if (notariosEN.DatosAdquiriente != null)
                    {
                        AddToList(notariosEN.DatosAdquiriente.CoproSocConyugalE);
                        if (notariosEN.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            AddToList(notariosEN.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            AddToList(notariosEN.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            AddToList(notariosEN.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            AddToList(notariosEN.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            AddToList(notariosEN.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }
                        if (notariosEN.DatosAdquiriente.DatosAdquirientesCopSC != null)
                        {
                            foreach (DatosAdquirientesCopSC docs in notariosEN.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                AddToList(docs.Nombre);
                                AddToList(docs.ApellidoPaterno);
                                AddToList(docs.ApellidoMaterno);
                                AddToList(docs.RFC);
                                AddToList(docs.CURP);
                                AddToList(docs.Porcentaje.ToString(formato).Replace(",", ""));
                            }
                        }
                    }
                }

                // Each partial-services entry writes version, permit number and property address
                // parts, skipping empty ones.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    foreach (CLS_ServiciosParcialesEntity serviciosPar in comprobante.Complemento.ServiciosParciales)
                    {
                        if (!string.IsNullOrEmpty(serviciosPar.Version))
                            AddToList(serviciosPar.Version);
                        if (!string.IsNullOrEmpty(serviciosPar.NumPerLicoAut))
                            AddToList(serviciosPar.NumPerLicoAut);
                        // Inmueble is dereferenced without a null check, so every entry needs a
                        // property object.
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Calle))
                            AddToList(serviciosPar.Inmueble.Calle);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.NoExterior))
                            AddToList(serviciosPar.Inmueble.NoExterior);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.NoInterior))
                            AddToList(serviciosPar.Inmueble.NoInterior);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Colonia))
                            AddToList(serviciosPar.Inmueble.Colonia);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Localidad))
                            AddToList(serviciosPar.Inmueble.Localidad);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Referencia))
                            AddToList(serviciosPar.Inmueble.Referencia);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Municipio))
                            AddToList(serviciosPar.Inmueble.Municipio);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.Estado))
                            AddToList(serviciosPar.Inmueble.Estado);
                        if (!string.IsNullOrEmpty(serviciosPar.Inmueble.CodigoPostal))
                            AddToList(serviciosPar.Inmueble.CodigoPostal);
                    }
                }

                // The used-vehicle complement writes version, both amounts, the vehicle
                // identifiers, the value and, when present, customs data.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    Entities.Complementos.VehiculoUsadoEntity vehiculo = comprobante.Complemento.VehiculoUsado;

                    if (!string.IsNullOrEmpty(vehiculo.Version))
                        AddToList(vehiculo.Version);

                    // Acquisition amount, sale amount and value are always written, padded to
                    // CantidadDecimales.
                    AddToList(vehiculo.MontoAdquisicion.ToString(formato).Replace(",", ""));
                    AddToList(vehiculo.MontoEnajenacion.ToString(formato).Replace(",", ""));

                    if (!string.IsNullOrEmpty(vehiculo.ClaveVehicular))
                        AddToList(vehiculo.ClaveVehicular);
                    if (!string.IsNullOrEmpty(vehiculo.Marca))
                        AddToList(vehiculo.Marca);
                    if (!string.IsNullOrEmpty(vehiculo.Tipo))
                        AddToList(vehiculo.Tipo);
                    if (!string.IsNullOrEmpty(vehiculo.Modelo))
                        AddToList(vehiculo.Modelo);
                    if (!string.IsNullOrEmpty(vehiculo.NumeroMotor))
                        AddToList(vehiculo.NumeroMotor);
                    if (!string.IsNullOrEmpty(vehiculo.NumeroSerie))
                        AddToList(vehiculo.NumeroSerie);
                    if (!string.IsNullOrEmpty(vehiculo.NIV))
                        AddToList(vehiculo.NIV);
                    AddToList(vehiculo.Valor.ToString(formato).Replace(",", ""));

                    // Customs data is written only when AduanaNumero is present; its date is then
                    // always written as yyyy-MM-dd, and the customs office only when present.
                    if (!string.IsNullOrEmpty(vehiculo.AduanaNumero))
                    {
                        if (!string.IsNullOrEmpty(vehiculo.AduanaNumero))
                            AddToList(vehiculo.AduanaNumero);
                        AddToList(vehiculo.AduanaFecha.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(vehiculo.Aduana))
                            AddToList(vehiculo.Aduana);
                    }
                }

                // The tax-legends complement is written only when at least one legend exists;
                // Version must be non-null, because Trim is called on it before the emptiness
                // check.
                if (comprobante.Complemento != null && (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0))
                {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                    foreach (CFDLib.Entities.Complementos.CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
                    {
                        // Each legend writes its provision, norm and text, trimmed, and skips any
                        // that are null or empty after trimming.
                        if (leyenda.disposicionFiscal != null)
                            if (!string.IsNullOrEmpty(leyenda.disposicionFiscal.Trim()))
                                AddToList(leyenda.disposicionFiscal.Trim());
                        if (leyenda.norma != null)
                            if (!string.IsNullOrEmpty(leyenda.norma.Trim()))
                                AddToList(leyenda.norma.Trim());
                        if (leyenda.textoLeyenda != null)
                            if (!string.IsNullOrEmpty(leyenda.textoLeyenda.Trim()))
                                AddToList(leyenda.textoLeyenda.Trim());
                    }
                }

                // Joins the fields and wraps them, e.g. fields "3.3", "A" and "100.00" give
                // "||3.3|A|100.00||".
                resultado = "||" + string.Join("|", _fields.ToArray()) + "||";
            }
            catch (System.Exception ex)
            {
                // Any exception from the steps above, such as a null nested object or a
                // FormatException from Convert.ToDecimal, goes back to the caller, and no partial
                // string is returned.
                throw ex;
            }

            // Reached only when the try finished, so resultado is always assigned here.
            return resultado;
        }
    }
}
