/*
 * Flattens a Comprobante, its concepts, its taxes and any attached complements into one
 * pipe-delimited string. GeneraCadena walks the object graph in a fixed order and passes each
 * value to AddToList. The instance list _fields is reset before the walk and joined after it, so
 * the output follows exactly the sequence of calls made in between. Numbers become text through
 * .NET "N" format strings, most of them driven by the CantidadDecimales argument, and the commas
 * are then stripped. Complement sections come after the comprobante-level taxes, each one only
 * when its entity is present.
 */
namespace CFDLib
{
    using System;
    using System.Collections.Generic;
    using System.Text.RegularExpressions;
    using CFDLib.Entities;
    using CFDLib.Entities.ComercioExteriorConstruccion;
    using CFDLib.Entities.Complementos.Nomina12;
    using CFDLib.Entities.Complementos.PagoTerceros;
    using CFDLib.Entities.Complementos.RecepcionPagos;
    using CFDLib.Entities.Cfd40;
    using CFDLib.Enumerations;

    /// <summary>
    /// Clase CFD40.
    /// </summary>
    public partial class CFD40
    {
        /// <summary>
        /// Metodo GeneraCadena.
        /// </summary>
        /// <param name="comprobante">variable comprobante</param>
        /// <param name="configuracion">variable configuracion</param>
        /// <returns>Regresa resultado.</returns>
        public string GeneraCadena(Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // The catch only rethrows what it receives. An exception from a null section or from
            // an amount string that cannot be parsed therefore leaves the method, and no partial
            // string is returned.
            try
            {
                // Builds the numeric format used for most amounts. With CantidadDecimales = 2 it
                // is "N2", so 1234.5 formats as "1,234.50" under a culture whose group separator
                // is a comma, and the Replace(",", "") calls below turn that into "1234.50". The
                // "N" format pads or rounds to that many decimals, so every amount that uses it
                // has the same number of digits after the point.
                string FormatoDecimales = string.Format("N{0}", CantidadDecimales);

                // The list is an instance field, so it is recreated on each call. Without this
                // reset, fields from an earlier call on the same object would appear at the start
                // of the new string.
                _fields = new List<string>();
                // Order matters here. Each AddToList call becomes the next pipe-separated element,
                // so moving a call moves its value in the final string. Version is always the
                // first element.
                AddToList(comprobante.Version);
                // Serie and Folio are checked only against null. An empty Serie still passes the
                // check and reaches AddToList.
                if (comprobante.Serie != null)
                    AddToList(comprobante.Serie);
                if (comprobante.Folio != null)
                    AddToList(comprobante.Folio.ToString());
                // The "s" format gives the sortable pattern yyyy-MM-ddTHH:mm:ss, with no time zone
                // and no fractional seconds. That is the shape the date takes in the string.
                AddToList(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-'));
                // FormaPago is kept only when it is non-empty and TipoDeComprobante is neither "T"
                // nor "P". Passing true to string.Compare ignores case, so "t" and "p" are
                // excluded as well.
                if (!string.IsNullOrEmpty(comprobante.FormaPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                        AddToList(comprobante.FormaPago);
                // NoCertificado is always added. It has no null or empty check.
                AddToList(comprobante.NoCertificado);
                // CondicionesDePago is skipped when it is null, empty or whitespace, and also for
                // the types "T", "P" and "N". When kept it is trimmed, so "  30 dias " becomes "30
                // dias".
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                        AddToList(comprobante.CondicionesDePago.Trim());

                // PRECOMPLEMENTOS.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    // With a RecepcionPagos complement present, SubTotal uses its default ToString
                    // instead of FormatoDecimales. The value keeps its own digits rather than
                    // being padded to CantidadDecimales.
                    AddToList(comprobante.SubTotal.ToString().Replace(",", ""));
                }
                else
                {
                    // Every other comprobante formats SubTotal with FormatoDecimales and removes
                    // the group commas. A value of 1500 with CantidadDecimales 2 gives "1500.00".
                    AddToList(comprobante.SubTotal.ToString(FormatoDecimales).Replace(",", ""));
                }

                // END COMPLEMENTOS.
                if (comprobante.Descuento > 0)
                    AddToList(comprobante.Descuento.ToString(FormatoDecimales).Replace(",", ""));
                // The Descuento just before this is written only when it is above zero, so a zero
                // discount adds no element. Moneda is trimmed and always added, and Trim is called
                // on it directly.
                AddToList(comprobante.Moneda.Trim());
                // TipoCambio is added only when it is positive and the currency is not "XXX". A
                // rate of exactly 1 uses "N0" and becomes "1". Any other rate gets six decimals,
                // so 17.5 becomes "17.500000".
                if (comprobante.TipoCambio > 0)
                    if (comprobante.Moneda != "XXX")
                        AddToList(comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0") : comprobante.TipoCambio.ToString("N6"));

                #region COMPLEMENTOS
                // Total follows the same rule as SubTotal. It uses the raw ToString when a
                // RecepcionPagos complement exists, and FormatoDecimales with commas removed
                // otherwise.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    AddToList(comprobante.Total.ToString().Replace(",", ""));
                }
                else
                {
                    // With CantidadDecimales 3, a Total of 1160 becomes "1160.000".
                    AddToList(comprobante.Total.ToString(FormatoDecimales).Replace(",", ""));
                }
                #endregion

                // TipoDeComprobante and ExportacionSAT are always added, in this order, right
                // after Total.
                AddToList(comprobante.TipoDeComprobante);
                AddToList(comprobante.ExportacionSAT);
                // MetodoPago has the same exclusions as FormaPago. It is left out for "T" and "P"
                // in any letter case, and also when it is null or empty.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                        AddToList(comprobante.MetodoPago);
                // LugarExpedicion is always added.
                AddToList(comprobante.LugarExpedicion);

                // PRECOMPLEMENTOS.
                if (comprobante.Confirmacion != null)
                {
                    // Only null is excluded here, so an empty Confirmacion still reaches
                    // AddToList.
                    AddToList(comprobante.Confirmacion);
                }

                // END PRECOMPLEMENTOS.
                // Global
                if (!string.IsNullOrWhiteSpace(comprobante.PeriodicidadSAT))
                    if (!string.IsNullOrWhiteSpace(comprobante.MesesSAT))
                        if (!string.IsNullOrWhiteSpace(comprobante.AnioSAT))
                        {
                            // The three global values go in together or not at all. If any of
                            // PeriodicidadSAT, MesesSAT or AnioSAT is null or whitespace, none of
                            // them is added.
                            AddToList(comprobante.PeriodicidadSAT);
                            AddToList(comprobante.MesesSAT);
                            AddToList(comprobante.AnioSAT);
                        }

                // Related documents add TipoRelacion once and then each UUID in list order. A
                // TipoRelacion with two entries therefore adds three elements. A CfdiRelacionados
                // with no entries still adds its TipoRelacion.
                if (comprobante.CfdiRelacionados != null)
                {
                    AddToList(comprobante.CfdiRelacionados.TipoRelacion);
                    if (comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                    {
                        foreach (CFDLib.Entities.Cfd40.CfdiRelacionado item in comprobante.CfdiRelacionados.CfdiRelacionado)
                            AddToList(item.UUID);
                    }
                }

                // Issuer data always adds Rfc, Nombre and RegimenFiscal. FacAtrAdquirente follows
                // only when it is non-null. Emisor itself is dereferenced without a check.
                AddToList(comprobante.Emisor.Rfc);
                AddToList(comprobante.Emisor.Nombre);
                AddToList(comprobante.Emisor.RegimenFiscal);
                if (comprobante.Emisor.FacAtrAdquirente != null)
                {
                    AddToList(comprobante.Emisor.FacAtrAdquirente);
                }

                // Receiver data always adds Rfc, Nombre and DomicilioFiscalReceptor.
                // ResidenciaFiscal and NumRegIdTrib follow only when non-null, then
                // RegimenFiscalReceptor and UsoCFDI are always added. The checks cover only null,
                // so empty strings still reach AddToList.
                AddToList(comprobante.Receptor.Rfc);
                AddToList(comprobante.Receptor.Nombre);
                AddToList(comprobante.Receptor.DomicilioFiscalReceptor);
                if (comprobante.Receptor.ResidenciaFiscal != null)
                    AddToList(comprobante.Receptor.ResidenciaFiscal);
                if (comprobante.Receptor.NumRegIdTrib != null)
                    AddToList(comprobante.Receptor.NumRegIdTrib);
                AddToList(comprobante.Receptor.RegimenFiscalReceptor);
                AddToList(comprobante.Receptor.UsoCFDI);

                // Set to true once any concept carries at least one transfer or retention. The
                // condition guarding the comprobante-level tax section reads it later.
                bool noImpuestos = false;
                // PARTIDAS 
                foreach (Concepto item in comprobante.Conceptos.Concepto)
                {
                    // Each concept is written in full, including its taxes, third-party data,
                    // customs data and parts, before the next concept starts. All nested data of
                    // concept one therefore comes before the ClaveProdServ of concept two.
                    AddToList(item.ClaveProdServ);
                    if (item.NoIdentificacion != null)
                        AddToList(item.NoIdentificacion);
                    // Cantidad uses the raw ToString when the comprobante has a RecepcionPagos or
                    // a NominaEntity12 complement. Otherwise it gets six decimals with commas
                    // stripped, so 2 becomes "2.000000" and 1250.5 becomes "1250.500000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        AddToList(item.Cantidad.ToString());
                    else
                        AddToList(item.Cantidad.ToString("N6").Replace(",", ""));
                    // ClaveUnidad and Descripcion are always added. Unidad, which sits between
                    // them, is added only when non-null.
                    AddToList(item.ClaveUnidad);                    
                    if (item.Unidad != null)
                        AddToList(item.Unidad);
                    AddToList(item.Descripcion);

                    // ValorUnitario splits the same way as Cantidad. Payment and payroll documents
                    // use the raw text, and all others use six decimals with commas stripped.
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        AddToList(item.ValorUnitario.ToString().Replace(",", ""));
                    else
                        AddToList(item.ValorUnitario.ToString("N6").Replace(",", ""));

                    // Importe splits differently from Cantidad and ValorUnitario. Only a
                    // RecepcionPagos complement selects the raw form, so payroll concepts still
                    // use FormatoDecimales.
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        AddToList(item.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        AddToList(item.Importe.ToString(FormatoDecimales).Replace(",", ""));
                    }
                    // A concept discount is added only when it is above zero, formatted with
                    // FormatoDecimales.
                    if (item.Descuento > 0)
                        AddToList(item.Descuento.ToString(FormatoDecimales).Replace(",", ""));
                    // ObjetoImpuesto is always added, before any tax detail of the concept.
                    AddToList(item.ObjetoImpuesto);

                    // Concept-level taxes are left out entirely when TipoDeComprobante is "T", in
                    // any letter case.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0)
                    {
                        // This block runs only when Impuestos exists and at least one of its
                        // Traslado or Retencion lists holds entries. An Impuestos object with
                        // empty lists adds nothing and leaves noImpuestos unchanged.
                        if (item.Impuestos != null && (((item.Impuestos.Traslados != null && item.Impuestos.Traslados.Traslado.Count > 0) || (item.Impuestos.Retenciones != null && item.Impuestos.Retenciones.Retencion.Count > 0))))
                        {
                            noImpuestos = true;
                            if (item.Impuestos.Traslados != null)
                            {
                                // Each transfer adds Base only when it is above zero, then
                                // Impuesto and TipoFactor always, then TasaOCuota and Importe
                                // under the rules below.
                                foreach (CFDLib.Entities.Cfd40.Traslado item40 in item.Impuestos.Traslados.Traslado)
                                {
                                    if (item40.Base > 0)
                                        AddToList(item40.Base.ToString(FormatoDecimales).Replace(",", ""));
                                    AddToList(item40.Impuesto);
                                    AddToList(item40.TipoFactor);
                                    // TasaOCuota is dropped only for an "Exento" factor with a
                                    // zero rate. It always has six decimals, so 0.16 becomes
                                    // "0.160000". For "Tasa" or "Cuota", even a zero rate is
                                    // written, as "0.000000".
                                    if (item40.TasaOCuota > 0 || item40.TipoFactor != "Exento")
                                        AddToList(item40.TasaOCuota.ToString("N6").Replace(",", ""));
                                    // Importe is never written for "Exento". For "Tasa" it is
                                    // written even when zero, and for other factors only when
                                    // above zero. With CantidadDecimales 2, a "Tasa" transfer with
                                    // Importe 0 adds "0.00", while a "Cuota" transfer with Importe
                                    // 0 adds nothing.
                                    if ((item40.Importe > 0 || item40.TipoFactor == "Tasa") && item40.TipoFactor != "Exento")
                                        AddToList(item40.Importe.ToString(FormatoDecimales).Replace(",", ""));
                                }
                            }

                            if (item.Impuestos.Retenciones != null)
                            {
                                // Retentions have no optional parts. Every entry adds Base,
                                // Impuesto, TipoFactor, TasaOCuota in six decimals, and Importe.
                                foreach (CFDLib.Entities.Cfd40.Retencion item40 in item.Impuestos.Retenciones.Retencion)
                                {
                                    AddToList(item40.Base.ToString(FormatoDecimales).Replace(",", ""));
                                    AddToList(item40.Impuesto);
                                    AddToList(item40.TipoFactor);
                                    AddToList(item40.TasaOCuota.ToString("N6").Replace(",", ""));
                                    AddToList(item40.Importe.ToString(FormatoDecimales).Replace(",", ""));
                                }
                            }
                        }
                    }

                    // A concept's third-party complement is written right after that concept's
                    // taxes. Each value in it is optional and is skipped when it is empty, zero or
                    // the minimum date, so absent data adds no element.
                    if (item.ComplementoConcepto != null && item.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        CLS_PorCuentadeTerceros PorCuentadeTerceros = item.ComplementoConcepto.PorCuentadeTerceros;
                        if (!String.IsNullOrEmpty(PorCuentadeTerceros.Version))
                            AddToList(PorCuentadeTerceros.Version);
                        if (!String.IsNullOrEmpty(PorCuentadeTerceros.RFC))
                            AddToList(PorCuentadeTerceros.RFC);
                        if (!String.IsNullOrEmpty(PorCuentadeTerceros.Nombre))
                            AddToList(PorCuentadeTerceros.Nombre);
                        // The address parts go in this fixed sequence: Calle, NoExterior,
                        // NoInterior, Colonia, Localidad, Referencia, Municipio, Estado, Pais,
                        // CodigoPostal. Reordering these checks reorders the output.
                        if (PorCuentadeTerceros.InformacionFiscalTercero != null)
                        {
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Calle))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Calle);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.NoExterior))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.NoExterior);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.NoInterior))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.NoInterior);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Colonia))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Colonia);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Localidad))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Localidad);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Referencia))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Referencia);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Municipio))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Municipio);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Estado))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Estado);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.Pais))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.Pais);
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
                                AddToList(PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
                        }
                        // The third-party customs data adds Numero, Fecha and Aduana, each only
                        // when set.
                        if (PorCuentadeTerceros.InformacionAduanera != null)
                        {
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionAduanera.Numero))
                                AddToList(PorCuentadeTerceros.InformacionAduanera.Numero);
                            // DateTime.MinValue marks an unset date and is skipped. Any other date
                            // is written as yyyy-MM-dd with no time part.
                            if (PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                AddToList(PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.InformacionAduanera.Aduana))
                                AddToList(PorCuentadeTerceros.InformacionAduanera.Aduana);
                        }
                        // For the parts of a third-party complement, only their customs entries
                        // are written here, in part order and then entry order.
                        if (PorCuentadeTerceros.Parte != null && PorCuentadeTerceros.Parte.Count > 0)
                        {
                            foreach (CLS_Parte part in PorCuentadeTerceros.Parte)
                            {
                                if (part.InformacionAduanera != null)
                                {
                                    foreach (CLS_InformacionAduanera ia in part.InformacionAduanera)
                                    {
                                        if (!String.IsNullOrEmpty(ia.Numero))
                                            AddToList(ia.Numero);
                                        if (ia.Fecha != DateTime.MinValue)
                                            AddToList(ia.Fecha.ToString("yyyy-MM-dd"));
                                        if (!String.IsNullOrEmpty(ia.Aduana))
                                            AddToList(ia.Aduana);
                                    }
                                }
                            }
                        }
                        // The property-account number is added only when CuentaPredial exists and
                        // its Numero is non-empty.
                        if (PorCuentadeTerceros.CuentaPredial != null)
                        {
                            if (!String.IsNullOrEmpty(PorCuentadeTerceros.CuentaPredial.Numero))
                                AddToList(PorCuentadeTerceros.CuentaPredial.Numero);
                        }
                        // Third-party retentions come before third-party transfers. Both are
                        // iterated directly from their lists.
                        if (PorCuentadeTerceros.Impuestos != null)
                        {
                            if (PorCuentadeTerceros.Impuestos.Retenciones != null)
                            {
                                // The retention tax is an enumeration value, so Enum.GetName
                                // writes its member name rather than its number. A value with no
                                // named member makes GetName return null.
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retencion in PorCuentadeTerceros.Impuestos.Retenciones)
                                {
                                    AddToList(Enum.GetName(typeof(enumImpuestoRetencion), retencion.Impuesto));
                                    AddToList(retencion.Importe.ToString(FormatoDecimales).Replace(",", ""));
                                }
                            }
                            if (PorCuentadeTerceros.Impuestos.Traslados != null)
                            {
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado traslado in PorCuentadeTerceros.Impuestos.Traslados)
                                {
                                    if (!String.IsNullOrEmpty(traslado.Impuesto))
                                        AddToList(traslado.Impuesto);
                                    // Third-party transfer rates use FormatoDecimales, not the six
                                    // decimals used for other rates. With CantidadDecimales 2,
                                    // 0.16 becomes "0.16". Zero rates and zero amounts are
                                    // skipped.
                                    if (traslado.Tasa > 0)
                                        AddToList(traslado.Tasa.ToString(FormatoDecimales).Replace(",", ""));
                                    if (traslado.Importe > 0)
                                        AddToList(traslado.Importe.ToString(FormatoDecimales).Replace(",", ""));
                                }
                            }
                        }
                    }

                    // Each customs entry adds its NumeroPedimento with doubled spaces reduced.
                    // Replace makes one left-to-right pass, so each pair of spaces becomes one
                    // space: four spaces become two, and three spaces also become two.
                    if (item.InformacionAduanera != null && item.InformacionAduanera.Count > 0)
                    {
                        foreach (var ia in item.InformacionAduanera)
                            AddToList(ia.NumeroPedimento.Replace("  ", " "));
                    }

                    // The property-account number is added whenever CuentaPredial exists, with no
                    // check on Numero.
                    if (item.CuentaPredial != null)
                        AddToList(item.CuentaPredial.Numero);
                    // parte
                    if (item.Parte != null && item.Parte.Count > 0)
                    {
                        // Each part adds ClaveProdServ, then NoIdentificacion if non-null, then
                        // its quantity, then Unidad if non-null, then Descripcion. ValorUnitario
                        // and Importe follow only when above zero, and the part's own customs
                        // numbers come last, all before the next part.
                        foreach (Parte part in item.Parte)
                        {
                            AddToList(part.ClaveProdServ);
                            if (part.NoIdentificacion != null)
                                AddToList(part.NoIdentificacion);
                            var cantidad = part.Cantidad;
                            // A part's quantity is formatted with "N6" and its commas are
                            // stripped, as the XML writes it.
                            AddToList(cantidad.ToString("N6").Replace(",", ""));
                            if (part.Unidad != null)
                                AddToList(part.Unidad);
                            AddToList(part.Descripcion);
                            // A part's ValorUnitario uses FormatoDecimales, unlike the concept's
                            // own ValorUnitario. With CantidadDecimales 2, 12.5 becomes "12.50"
                            // rather than "12.500000".
                            if (part.ValorUnitario > 0)
                                AddToList(part.ValorUnitario.ToString(FormatoDecimales).Replace(",", ""));
                            if (part.Importe > 0)
                                AddToList(part.Importe.ToString(FormatoDecimales).Replace(",", ""));
                            // Info aduanera
                            if (part.InformacionAduanera != null && part.InformacionAduanera.Count > 0)
                            {
                                // This uses the same single-pass reduction of doubled spaces as
                                // the concept-level customs numbers.
                                foreach (var ia in part.InformacionAduanera)
                                    AddToList(ia.NumeroPedimento.Replace("  ", " "));
                            }
                        }
                    }
                }

                // IMPUESTOS 
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 || noImpuestos == false)
                {
                    // Comprobante-level taxes are written only when the retention list or the
                    // transfer list exists and holds entries. A summary whose lists are empty adds
                    // nothing, not even its totals.
                    if (comprobante.Impuestos != null && (((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))))
                    {
                        if (comprobante.Impuestos.Retenciones != null)
                        {
                            // Summary retentions carry only Impuesto and Importe per entry, unlike
                            // the five-value concept retentions.
                            foreach (CFDLib.Entities.Cfd40.Retencion item40 in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                AddToList(item40.Impuesto);
                                AddToList(item40.Importe.ToString(FormatoDecimales).Replace(",", ""));
                            }
                        }

                        // TotalImpuestosRetenidos comes after all retention entries and is added
                        // only when it is above zero.
                        if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                            AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(FormatoDecimales).Replace(",", ""));

                        if (comprobante.Impuestos.Traslados != null)
                        {
                            // Summary transfers always write Base, Impuesto, TipoFactor and
                            // Importe. TasaOCuota follows the same "Exento" rule as concept
                            // transfers: it is dropped only for "Exento" with a zero rate.
                            foreach (CFDLib.Entities.Cfd40.Traslado item40 in comprobante.Impuestos.Traslados.Traslado)
                            {
                                AddToList(item40.Base.ToString(FormatoDecimales).Replace(",", ""));
                                AddToList(item40.Impuesto);
                                AddToList(item40.TipoFactor);
                                if (item40.TasaOCuota > 0 || item40.TipoFactor != "Exento")
                                    AddToList(item40.TasaOCuota.ToString("N6").Replace(",", ""));
                                AddToList(item40.Importe.ToString(FormatoDecimales).Replace(",", ""));
                            }
                        }

                        // TotalImpuestosTraslados follows the transfer entries whenever at least
                        // one transfer exists, even when the total is zero.
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            AddToList(comprobante.Impuestos.TotalImpuestosTraslados.ToString(FormatoDecimales).Replace(",", ""));
                    }
                }

                #region COMPLEMENTOS

                // Local taxes recompute their totals from the entries before writing them. The
                // totals are stored back on the comprobante's ImpuestosLocales, so the caller's
                // object is changed by this call.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    // Resetting to 0 before summing means any total supplied by the caller is
                    // replaced. Only entries with a non-empty name and an Importe above zero
                    // count. Named retentions of 10.5, 0 and 4.25 give 14.75.
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0;
                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null)
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0 )
                        {
                            foreach (RetencionLocalEntity item in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                if (!string.IsNullOrEmpty(item.ImpLocRetenido))
                                    if (item.Importe > 0)
                                        comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones += item.Importe;
                            }
                        }

                    // Transfers are summed the same way, with the same filter on the name and a
                    // positive Importe.
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0;
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null)
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (TrasladoLocalEntity item in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                if (!string.IsNullOrEmpty(item.ImpLocTrasladado))
                                    if (item.Importe > 0)
                                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados += item.Importe;
                            }
                        }
                    // Both totals were just set to 0, so neither is null here. Whenever this
                    // complement exists, its Version and both totals are written, even with no
                    // entries, in which case the totals appear as "0.00".
                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                    {
                        AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        // The local totals use a fixed "N2" whatever CantidadDecimales is, so
                        // 14.75 stays "14.75" and 3 becomes "3.00".
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));

                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null)
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                // Entries are written with the same filter used when summing, so
                                // exactly the summed entries appear here. Each one adds its name,
                                // its rate and its amount, all in "N2".
                                foreach (RetencionLocalEntity item in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    if (!string.IsNullOrEmpty(item.ImpLocRetenido))
                                        if (item.Importe > 0)
                                        {
                                            AddToList(item.ImpLocRetenido);
                                            AddToList(item.TasadeRetencion.ToString("N2").Replace(",", ""));
                                            AddToList(item.Importe.ToString("N2").Replace(",", ""));
                                        }
                                }
                            }

                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null)
                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                // Local transfers come after the local retentions, with the same
                                // three values per entry.
                                foreach (TrasladoLocalEntity item in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    if (!string.IsNullOrEmpty(item.ImpLocTrasladado))
                                        if (item.Importe > 0)
                                        {
                                            AddToList(item.ImpLocTrasladado);
                                            AddToList(item.TasadeTraslado.ToString("N2").Replace(",", ""));
                                            AddToList(item.Importe.ToString("N2").Replace(",", ""));
                                        }
                                }
                            }
                    }
                }

                // The detallista section is written only when amountTotalAmount is non-zero.
                if (comprobante.ComplementoDetallista != null)
                {
                    if (comprobante.ComplementoDetallista.amountTotalAmount != 0 || comprobante.ComplementoDetallista.amountTotalAmount != 0.00)
                    {
                        ComplementoDetallista miDetallista = comprobante.ComplementoDetallista;
                        if (!String.IsNullOrEmpty(miDetallista.documentStructureVersion))
                            AddToList(miDetallista.documentStructureVersion);
                        if (!String.IsNullOrEmpty(miDetallista.referenceIdentification))
                            AddToList(miDetallista.referenceIdentification);
                        // referenceDate is written as yyyy-MM-dd with no unset-date check, unlike
                        // most other dates in this method.
                        AddToList(miDetallista.referenceDate.ToString("yyyy-MM-dd"));
                        if (!String.IsNullOrEmpty(miDetallista.glnBuyer))
                            AddToList(miDetallista.glnBuyer);
                        if (!String.IsNullOrEmpty(miDetallista.glnOfSeller))
                            AddToList(miDetallista.glnOfSeller);
                        if (!String.IsNullOrEmpty(miDetallista.alternatePartyIdentification))
                            AddToList(miDetallista.alternatePartyIdentification);
                        // The total amount and the allowance-charge amount are always written in
                        // this section, both with FormatoDecimales. The allowance-charge type sits
                        // between them when it is non-empty.
                        AddToList(miDetallista.amountTotalAmount.ToString(FormatoDecimales).Replace(",", ""));
                        if (!String.IsNullOrEmpty(miDetallista.specialServicesTypeOfTotalAllowanceCharge))
                            AddToList(miDetallista.specialServicesTypeOfTotalAllowanceCharge);
                        AddToList(miDetallista.amountOfTotalAllowanceCharge.ToString(FormatoDecimales).Replace(",", ""));
                    }
                }

                #region RECEPCION PAGOS
                // The payments section needs a RecepcionPagos complement with at least one Pago.
                // Its Version comes first, then each payment in list order.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    if (!String.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        AddToList(comprobante.Complemento.RecepcionPagos.Version);
                    foreach (CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                    {
                        
                        // Totales is read from each payment, so these totals are written inside
                        // every payment's group rather than once for the complement. Each total is
                        // written only when above zero, and Totales itself is dereferenced without
                        // a null check.
                        if (pago.Totales.TotalRetencionesIVA > 0)
                            AddToList(pago.Totales.TotalRetencionesIVA.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalRetencionesISR > 0)
                            AddToList(pago.Totales.TotalRetencionesISR.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalRetencionesIEPS > 0)
                            AddToList(pago.Totales.TotalRetencionesIEPS.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosBaseIVA16 > 0)
                            AddToList(pago.Totales.TotalTrasladosBaseIVA16.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosImpuestoIVA16 > 0)
                            AddToList(pago.Totales.TotalTrasladosImpuestoIVA16.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosBaseIVA8 > 0)
                            AddToList(pago.Totales.TotalTrasladosBaseIVA8.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosImpuestoIVA8 > 0)
                            AddToList(pago.Totales.TotalTrasladosImpuestoIVA8.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosBaseIVA0 > 0)
                            AddToList(pago.Totales.TotalTrasladosBaseIVA0.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosImpuestoIVA0 > 0)
                            AddToList(pago.Totales.TotalTrasladosImpuestoIVA0.ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (pago.Totales.TotalTrasladosBaseIVAExento > 0)
                            AddToList(pago.Totales.TotalTrasladosBaseIVAExento.ToString(FormatoDecimales).Replace(",", "").Trim());

                        // MontoTotalPagos closes the totals and comes before the payment's own
                        // fields.
                        if (pago.Totales.MontoTotalPagos > 0)
                            AddToList(pago.Totales.MontoTotalPagos.ToString(FormatoDecimales).Replace(",", "").Trim());
                        // Payment fields are plain strings and are copied as given when non-empty.
                        // Only TipoCambioP and Monto are reformatted.
                        if (!string.IsNullOrEmpty(pago.FechaPago))
                            AddToList(pago.FechaPago);
                        if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                            AddToList(pago.FormaDePagoP);
                        if (!string.IsNullOrEmpty(pago.MonedaP))
                            AddToList(pago.MonedaP);

                        if (!string.IsNullOrEmpty(pago.TipoCambioP))
                        {
                            // A rate given as exactly "1.000000" or "1" becomes "1". Any other
                            // text is parsed by Convert.ToDecimal under the current culture and
                            // rewritten with six decimals, so "17.25" becomes "17.250000". A value
                            // such as "1.0" does not match the text test, so it takes the parse
                            // path and becomes "1.000000".
                            if (pago.TipoCambioP == "1.000000" || pago.TipoCambioP == "1")
                                AddToList("1");
                            else
                                AddToList(Convert.ToDecimal(pago.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                        }

                        // Monto is held as text. It is parsed and rewritten with FormatoDecimales,
                        // so "1500" with CantidadDecimales 2 becomes "1500.00". Text that cannot
                        // be parsed raises a FormatException, which leaves the method.
                        if (!String.IsNullOrEmpty(pago.Monto))
                            AddToList(Convert.ToDecimal(pago.Monto).ToString(FormatoDecimales).Replace(",", "").Trim());

                        if (!String.IsNullOrEmpty(pago.NumOperacion))
                            AddToList(pago.NumOperacion);

                        if (!String.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                            AddToList(pago.RfcEmisorCtaOrd);

                        if (!String.IsNullOrEmpty(pago.NomBancoOrdExt))
                            AddToList(pago.NomBancoOrdExt);

                        if (!String.IsNullOrEmpty(pago.CtaOrdenante))
                            AddToList(pago.CtaOrdenante);

                        if (!String.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                            AddToList(pago.RfcEmisorCtaBen);

                        if (!String.IsNullOrEmpty(pago.CtaBeneficiario))
                            AddToList(pago.CtaBeneficiario);

                        // The payment-chain fields come after the account fields in the order
                        // TipoCadPago, CertPago, CadPago, SelloPago, each only when non-empty.
                        if (!string.IsNullOrEmpty(pago.TipoCadPago))
                            AddToList(pago.TipoCadPago);
                        if (!String.IsNullOrEmpty(pago.CertPago))
                            AddToList(pago.CertPago);
                        if (!String.IsNullOrEmpty(pago.CadPago))
                            AddToList(pago.CadPago);
                        if (!String.IsNullOrEmpty(pago.SelloPago))
                            AddToList(pago.SelloPago);

                        // Each related document writes its identifiers, currency and rate, then
                        // its installment and balances, then its tax object and optional taxes,
                        // all before the next document.
                        if (pago.Documentos != null)
                        {
                            foreach (CLS_DoctoRelacionado doc in pago.Documentos)
                            {
                                if (!String.IsNullOrEmpty(doc.IdDocumento))
                                    AddToList(doc.IdDocumento);

                                if (!String.IsNullOrEmpty(doc.Serie))
                                    AddToList(doc.Serie);

                                if (!String.IsNullOrEmpty(doc.Folio))
                                    AddToList(doc.Folio);

                                if (!String.IsNullOrEmpty(doc.MonedaDR))
                                    AddToList(doc.MonedaDR);

                                if (!string.IsNullOrEmpty(doc.TipoCambioDR))
                                {
                                    // This follows the same rule as TipoCambioP. "1" or "1.000000"
                                    // becomes "1", and anything else is parsed and given six
                                    // decimals.
                                    if (doc.TipoCambioDR == "1.000000" || doc.TipoCambioDR == "1")
                                        AddToList("1");
                                    else
                                        AddToList(Convert.ToDecimal(doc.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                }

                                if (!String.IsNullOrEmpty(doc.NumParcialidad))
                                    AddToList(doc.NumParcialidad);

                                // The three balances are parsed from text and rewritten with
                                // FormatoDecimales. With two decimals, "1000" becomes "1000.00"
                                // and "250.5" becomes "250.50". Each balance is skipped when
                                // empty.
                                if (!String.IsNullOrEmpty(doc.ImpSaldoAnt))
                                    AddToList(Convert.ToDecimal(doc.ImpSaldoAnt).ToString(FormatoDecimales).Replace(",", "").Trim());

                                if (!String.IsNullOrEmpty(doc.ImpPagado))
                                    AddToList(Convert.ToDecimal(doc.ImpPagado).ToString(FormatoDecimales).Replace(",", "").Trim());

                                if (!String.IsNullOrEmpty(doc.ImpSaldoInsoluto))
                                    AddToList(Convert.ToDecimal(doc.ImpSaldoInsoluto).ToString(FormatoDecimales).Replace(",", "").Trim());

                                // ObjetoImpDR is written whenever it is non-empty. The document's
                                // taxes follow only when it equals "02" and ImpuestosDR exists.
                                // The single & evaluates both operands, and neither operand
                                // dereferences anything.
                                if (!string.IsNullOrEmpty(doc.ObjetoImpDR))
                                {
                                    AddToList(doc.ObjetoImpDR);
                                    if (doc.ObjetoImpDR == "02" & doc.ImpuestosDR != null)
                                    {
                                        if (doc.ImpuestosDR.Retenciones != null)
                                        {
                                            // Document retentions, and then transfers, each write
                                            // all five values with no zero or "Exento" filtering.
                                            // Base 100, rate 0.16 and Importe 16 with two decimals
                                            // give "100.00", Impuesto, TipoFactor, "0.160000" and
                                            // "16.00".
                                            foreach (CFDLib.Entities.Cfd40.Retencion retencion in doc.ImpuestosDR.Retenciones.Retencion)
                                            {
                                                AddToList(retencion.Base.ToString(FormatoDecimales).Replace(",", "").Trim());
                                                AddToList(retencion.Impuesto);
                                                AddToList(retencion.TipoFactor);
                                                AddToList(retencion.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                AddToList(retencion.Importe.ToString(FormatoDecimales).Replace(",", "").Trim());
                                            }
                                        }
                                        
                                        if(doc.ImpuestosDR.Traslados != null)
                                        {
                                            foreach (CFDLib.Entities.Cfd40.Traslado traslado in doc.ImpuestosDR.Traslados.Traslado)
                                            {
                                                AddToList(traslado.Base.ToString(FormatoDecimales).Replace(",", "").Trim());
                                                AddToList(traslado.Impuesto);
                                                AddToList(traslado.TipoFactor);
                                                AddToList(traslado.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                AddToList(traslado.Importe.ToString(FormatoDecimales).Replace(",", "").Trim());
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Payment-level taxes come after all related documents of that payment.
                        // Their values are strings that are only trimmed, so the digits are
                        // written exactly as stored, not through FormatoDecimales.
                        if (pago.Impuestos != null)
                        {
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos impuestos in pago.Impuestos)
                            {
                                if (impuestos.Retenciones != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retencion in impuestos.Retenciones)
                                    {
                                        if (!String.IsNullOrEmpty(retencion.Impuesto))
                                            AddToList(retencion.Impuesto);

                                        if (!String.IsNullOrEmpty(retencion.Importe))
                                            AddToList(retencion.Importe.Trim());
                                    }
                                }
                                if (impuestos.Traslados != null)
                                {
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslado in impuestos.Traslados)
                                    {
                                        if (!String.IsNullOrEmpty(traslado.Base))
                                            AddToList(traslado.Base.Trim());

                                        if (!String.IsNullOrEmpty(traslado.Impuesto))
                                            AddToList(traslado.Impuesto);

                                        if (!String.IsNullOrEmpty(traslado.TipoFactor))
                                            AddToList(traslado.TipoFactor);

                                        if (!String.IsNullOrEmpty(traslado.TasaOCuota))
                                            AddToList(traslado.TasaOCuota.Trim());

                                        if (!String.IsNullOrEmpty(traslado.Importe))
                                            AddToList(traslado.Importe.Trim());
                                    }
                                }
                            }
                        }
                    }
                }

                #endregion

                #region COMERCIO EXTERIOR

                // Each foreign-trade complement in the list is written in full before the next
                // one. The pattern [ ]{2,} matches runs of two or more plain spaces. After Trim,
                // replacing them with one space turns " Av.   Central " into "Av. Central". Postal
                // codes skip this normalization.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null)
                {
                    RegexOptions options = RegexOptions.None;
                    Regex regex = new Regex("[ ]{2,}", options);
                    foreach (CLS_ComercioExteriorEntity comExt in comprobante.Complemento.ComercioExterior)
                    {
                        if (!String.IsNullOrEmpty(comExt.Version))
                            AddToList(comExt.Version);
                        if (!String.IsNullOrEmpty(comExt.MotivoTraslado))
                            AddToList(comExt.MotivoTraslado);
                        if (!String.IsNullOrEmpty(comExt.TipoOperacion))
                            AddToList(comExt.TipoOperacion);
                        if (!String.IsNullOrEmpty(comExt.ClaveDePedimento))
                            AddToList(comExt.ClaveDePedimento);
                        // CertificadoOrigen and Subdivision are written through ToString when
                        // non-null, so their text is whatever their type produces.
                        if (comExt.CertificadoOrigen != null)
                            AddToList(comExt.CertificadoOrigen.ToString());
                        if (!String.IsNullOrEmpty(comExt.NumCertificadoOrigen))
                            AddToList(comExt.NumCertificadoOrigen);
                        if (!String.IsNullOrEmpty(comExt.NumeroExportadorConfiable))
                            AddToList(comExt.NumeroExportadorConfiable);
                        if (!String.IsNullOrEmpty(comExt.Incoterm))
                            AddToList(comExt.Incoterm);
                        if (comExt.Subdivision != null)
                            AddToList(comExt.Subdivision.ToString());
                        if (!String.IsNullOrEmpty(comExt.Observaciones))
                            AddToList(comExt.Observaciones);
                        // TipoCambioUSD uses the raw ToString and is skipped when zero. TotalUSD
                        // is always written with two decimals, so 1234.5 becomes "1234.50".
                        if (comExt.TipoCambioUSD != 0)
                            AddToList(comExt.TipoCambioUSD.ToString());
                        AddToList(comExt.TotalUSD.ToString("N2").Replace(",", "").Trim());
                        // Emisor and its Domicilio are dereferenced without null checks. Each
                        // non-empty address part is trimmed and has its space runs collapsed.
                        if (!String.IsNullOrEmpty(comExt.Emisor.Curp))
                            AddToList(comExt.Emisor.Curp);
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Calle))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Calle.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.NumeroExterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.NumeroInterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Colonia))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Colonia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Localidad))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Localidad.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Referencia))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Referencia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Municipio))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Municipio.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Estado))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Estado.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.Pais))
                            AddToList(regex.Replace(comExt.Emisor.Domicilio.Pais.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Emisor.Domicilio.CodigoPostal))
                            AddToList(comExt.Emisor.Domicilio.CodigoPostal);
                        // The owner block is entered when Propietario exists and its number is not
                        // the empty string. A null number passes this test but is then skipped by
                        // IsNullOrEmpty, which leaves only ResidenciaFiscal.
                        if (comExt.Propietario != null && comExt.Propietario.PropietarioNumRegIdTrib != "")
                        {
                            if (!String.IsNullOrEmpty(comExt.Propietario.PropietarioNumRegIdTrib))
                                AddToList(comExt.Propietario.PropietarioNumRegIdTrib);
                            if (!String.IsNullOrEmpty(comExt.Propietario.ResidenciaFiscal))
                                AddToList(comExt.Propietario.ResidenciaFiscal);
                        }
                        // The receiver's address parts are written in the same order, and with the
                        // same normalization, as the issuer's.
                        if (!String.IsNullOrEmpty(comExt.Receptor.NumRegIdTrib))
                            AddToList(comExt.Receptor.NumRegIdTrib);
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Calle))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Calle.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.NumeroExterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.NumeroInterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Colonia))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Colonia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Localidad))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Localidad.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Referencia))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Referencia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Municipio))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Municipio.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Estado))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Estado.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.Pais))
                            AddToList(regex.Replace(comExt.Receptor.Domicilio.Pais.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Receptor.Domicilio.CodigoPostal))
                            AddToList(comExt.Receptor.Domicilio.CodigoPostal);
                        // The Destinatario also adds its Nombre, normalized like the address
                        // parts, ahead of its address.
                        if (!String.IsNullOrEmpty(comExt.Destinatario.NumRegIdTrib))
                            AddToList(comExt.Destinatario.NumRegIdTrib);
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Nombre))
                            AddToList(regex.Replace(comExt.Destinatario.Nombre.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Calle))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Calle.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.NumeroExterior))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.NumeroInterior))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Colonia))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Colonia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Localidad))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Localidad.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Referencia))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Referencia.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Municipio))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Municipio.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Estado))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Estado.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.Pais))
                            AddToList(regex.Replace(comExt.Destinatario.Domicilio.Pais.Trim(), " "));
                        if (!String.IsNullOrEmpty(comExt.Destinatario.Domicilio.CodigoPostal))
                            AddToList(comExt.Destinatario.Domicilio.CodigoPostal);

                        // Mercancias and each DescripcionesEspecificas list are iterated without
                        // null checks. CantidadAduana and ValorUnitarioAduana use the raw ToString
                        // and are skipped when zero. ValorDolares is always written with two
                        // decimals.
                        foreach (CLS_Mercancia mercancia in comExt.Mercancias)
                        {
                            if (!String.IsNullOrEmpty(mercancia.NoIdentificacion))
                                AddToList(mercancia.NoIdentificacion);
                            if (!String.IsNullOrEmpty(mercancia.FraccionArancelaria))
                                AddToList(mercancia.FraccionArancelaria);
                            if (mercancia.CantidadAduana != 0)
                                AddToList(mercancia.CantidadAduana.ToString().Replace(",", "").Trim());
                            if (!String.IsNullOrEmpty(mercancia.UnidadAduana))
                                AddToList(mercancia.UnidadAduana);
                            if (mercancia.ValorUnitarioAduana != 0)
                                AddToList(mercancia.ValorUnitarioAduana.ToString());
                            AddToList(mercancia.ValorDolares.ToString("N2").Replace(",", "").Trim());
                            // Each specific description writes Marca, Modelo, SubModelo and
                            // NumeroSerie, each only when non-empty.
                            foreach (CLS_DescripcionEspecifica desp in mercancia.DescripcionesEspecificas)
                            {
                                if (!String.IsNullOrEmpty(desp.Marca))
                                    AddToList(desp.Marca);
                                if (!String.IsNullOrEmpty(desp.Modelo))
                                    AddToList(desp.Modelo);
                                if (!String.IsNullOrEmpty(desp.SubModelo))
                                    AddToList(desp.SubModelo);
                                if (!String.IsNullOrEmpty(desp.NumeroSerie))
                                    AddToList(desp.NumeroSerie);
                            }
                        }
                    }
                }

                #endregion

                #region INE CONSTRUCCIÓN

                // Each INE complement writes its header values first. Then, for each Entidad, it
                // writes ClaveEntidad and Ambito, followed by the IdContabilidad of every
                // Contabilidad entry. Zero ids are skipped at both levels.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity INE in comprobante.Complemento.INEConstruccion)
                    {

                        if (!String.IsNullOrEmpty(INE.Version))
                            AddToList(INE.Version);
                        if (!String.IsNullOrEmpty(INE.TipoProceso))
                            AddToList(INE.TipoProceso);
                        if (!String.IsNullOrEmpty(INE.TipoComite))
                            AddToList(INE.TipoComite);
                        if (INE.IdContabilidad != 0)
                            AddToList(INE.IdContabilidad.ToString());

                        foreach (CFDLib.Entities.INEConstruccion.CLS_Entidad entidad in INE.Entidad)
                        {

                            if (!String.IsNullOrEmpty(entidad.ClaveEntidad))
                                AddToList(entidad.ClaveEntidad);
                            if (!String.IsNullOrEmpty(entidad.Ambito))
                                AddToList(entidad.Ambito);

                            foreach (CFDLib.Entities.INEConstruccion.CLS_Contabilidad contabilidad in entidad.Contabilidad)
                            {

                                if (contabilidad.IdContabilidad != 0)
                                    AddToList(contabilidad.IdContabilidad.ToString());
                            }
                        }
                    }
                }

                #endregion

                #region NÓMINA 1.2

                // Each payroll entity is written as one unbroken block, in this order: header,
                // issuer, receiver, perceptions, deductions, other payments, incapacities.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity nom in comprobante.Complemento.NominaEntity12)
                    {
                        NominaEntity nomina = nom;

                        AddToList(nomina.Version);
                        AddToList(nomina.TipoNomina);
                        // The three payment dates are always written as yyyy-MM-dd, with no
                        // unset-date check. NumDiasPagados uses three decimals, so 15 becomes
                        // "15.000" and 7.5 becomes "7.500".
                        AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                        AddToList(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));

                        // The totals of perceptions and deductions are written only when non-zero.
                        if (nomina.TotalPercepciones != 0)
                            AddToList(nomina.TotalPercepciones.ToString(FormatoDecimales).Replace(",", ""));
                        if (nomina.TotalDeducciones != 0)
                            AddToList(nomina.TotalDeducciones.ToString(FormatoDecimales).Replace(",", ""));

                        // TotalOtrosPagos is considered only when OtrosPagos has entries. A
                        // non-zero total is always written. A zero total is written only when
                        // there is exactly one entry and its TipoOtroPago is "002". With that
                        // single entry and CantidadDecimales 2, "0.00" is added; with two entries
                        // and a zero total, nothing is added.
                        if (nomina.OtrosPagos != null)
                        {
                            if (nomina.OtrosPagos.Count > 0)
                            {
                                if (nomina.TotalOtrosPagos != 0)
                                {
                                    AddToList(nomina.TotalOtrosPagos.ToString(FormatoDecimales).Replace(",", ""));
                                }
                                else
                                {
                                    if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == 0)
                                    {
                                        AddToList(nomina.TotalOtrosPagos.ToString(FormatoDecimales).Replace(",", ""));
                                    }
                                }
                            }
                        }

                        // Emisor is dereferenced directly. Curp, RegistroPatronal and
                        // RfcPatronOrigen each appear only when non-empty.
                        if (!String.IsNullOrEmpty(nomina.Emisor.Curp))
                            AddToList(nomina.Emisor.Curp);
                        if (!String.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                            AddToList(nomina.Emisor.RegistroPatronal);
                        if (!String.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                            AddToList(nomina.Emisor.RfcPatronOrigen);

                        // When EntidadSNCF exists, MontoRecursoPropio is always written, even when
                        // OrigenRecurso is empty.
                        if (nomina.Emisor.EntidadSNCF != null)
                        {
                            if (!String.IsNullOrEmpty(nomina.Emisor.EntidadSNCF.OrigenRecurso))
                                AddToList(nomina.Emisor.EntidadSNCF.OrigenRecurso);
                            AddToList(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(FormatoDecimales).Replace(",", ""));
                        }

                        // Most receiver fields appear only when non-empty or set. TipoRegimen and
                        // ClaveEntFed are always written through ToString.
                        if (nomina.Receptor != null)
                        {
                            if (!String.IsNullOrEmpty(nomina.Receptor.Curp))
                                AddToList(nomina.Receptor.Curp);
                            if (!String.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                                AddToList(nomina.Receptor.NumSeguridadSocial);
                            // DateTime.MinValue marks an unset start date, which is skipped.
                            if (nomina.Receptor.FechaInicioRelLaboral != DateTime.MinValue)
                                AddToList(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                            if (!String.IsNullOrEmpty(nomina.Receptor.Antigüedad))
                                AddToList(nomina.Receptor.Antigüedad.ToString());
                            if (!String.IsNullOrEmpty(nomina.Receptor.TipoContrato))
                                AddToList(nomina.Receptor.TipoContrato);
                            if (!String.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                                AddToList(nomina.Receptor.Sindicalizado.ToString());
                            if (!String.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                                AddToList(nomina.Receptor.TipoJornada);

                            AddToList(nomina.Receptor.TipoRegimen.ToString());

                            if (!String.IsNullOrEmpty(nomina.Receptor.NumEmpleado))
                                AddToList(nomina.Receptor.NumEmpleado);
                            if (!String.IsNullOrEmpty(nomina.Receptor.Departamento))
                                AddToList(nomina.Receptor.Departamento);
                            if (!String.IsNullOrEmpty(nomina.Receptor.Puesto))
                                AddToList(nomina.Receptor.Puesto);
                            if (!String.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                                AddToList(nomina.Receptor.RiesgoPuesto.ToString());
                            if (!String.IsNullOrEmpty(nomina.Receptor.PeriodicidadPago))
                                AddToList(nomina.Receptor.PeriodicidadPago);
                            if (!String.IsNullOrEmpty(nomina.Receptor.Banco))
                                AddToList(nomina.Receptor.Banco.ToString());
                            if (!String.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                                AddToList(nomina.Receptor.CuentaBancaria.ToString());
                            // Each of the two salary amounts is skipped when zero and otherwise
                            // uses FormatoDecimales.
                            if (nomina.Receptor.SalarioBaseCotApor != 0)
                                AddToList(nomina.Receptor.SalarioBaseCotApor.ToString(FormatoDecimales).Replace(",", ""));
                            if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                                AddToList(nomina.Receptor.SalarioDiarioIntegrado.ToString(FormatoDecimales).Replace(",", ""));

                            AddToList(nomina.Receptor.ClaveEntFed.ToString());

                            if (nomina.Receptor.SubContrataciones != null)
                            {
                                if (nomina.Receptor.SubContrataciones.Count > 0)
                                {
                                    // Each subcontracting entry writes RfcLabora and
                                    // PorcentajeTiempo. The percentage uses FormatoDecimales, so
                                    // 50 with two decimals is "50.00".
                                    foreach (SubContratacionEntity item in nomina.Receptor.SubContrataciones)
                                    {
                                        AddToList(item.RfcLabora.ToString());
                                        AddToList(item.PorcentajeTiempo.ToString(FormatoDecimales).Replace(",", ""));
                                    }
                                }
                            }
                        }

                        // The perception totals for salaries, separation and retirement are
                        // written only when non-zero. TotalGravado and TotalExento are always
                        // written, even when they are "0.00".
                        if (nomina.Percepciones != null)
                        {
                            if (nomina.Percepciones.TotalSueldos != 0)
                                AddToList(nomina.Percepciones.TotalSueldos.ToString(FormatoDecimales).Replace(",", ""));
                            if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                                AddToList(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(FormatoDecimales).Replace(",", ""));
                            if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                                AddToList(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(FormatoDecimales).Replace(",", ""));

                            AddToList(nomina.Percepciones.TotalGravado.ToString(FormatoDecimales).Replace(",", ""));
                            AddToList(nomina.Percepciones.TotalExento.ToString(FormatoDecimales).Replace(",", ""));
                            if (nomina.Percepciones.Percepciones != null)
                            {
                                if (nomina.Percepciones.Percepciones.Count > 0)
                                {
                                    // Each perception writes its type, key and concept when
                                    // non-empty, then both amounts unconditionally. Stock data and
                                    // overtime data follow when present.
                                    foreach (PercepcionEntity item in nomina.Percepciones.Percepciones)
                                    {
                                        if (!String.IsNullOrEmpty(item.TipoPercepcion))
                                            AddToList(item.TipoPercepcion);
                                        if (!String.IsNullOrEmpty(item.Clave))
                                            AddToList(item.Clave);
                                        if (!String.IsNullOrEmpty(item.Concepto))
                                            AddToList(item.Concepto);

                                        AddToList(item.ImporteGravado.ToString(FormatoDecimales).Replace(",", ""));
                                        AddToList(item.ImporteExento.ToString(FormatoDecimales).Replace(",", ""));

                                        if (item.AccionesOTitulos != null)
                                        {
                                            AddToList(item.AccionesOTitulos.ValorMercado.ToString(FormatoDecimales).Replace(",", ""));
                                            AddToList(item.AccionesOTitulos.PrecioAlOtorgarse.ToString(FormatoDecimales).Replace(",", ""));
                                        }

                                        if (item.HorasExtra != null)
                                        {
                                            if (item.HorasExtra.Count > 0)
                                            {
                                                // Overtime Dias and HorasExtra use the raw ToString
                                                // with commas removed, TipoHoras goes through
                                                // ToString, and ImportePagado uses FormatoDecimales.
                                                foreach (HorasExtraEntity hora in item.HorasExtra)
                                                {
                                                    AddToList(hora.Dias.ToString().Replace(",", ""));
                                                    AddToList(hora.TipoHoras.ToString());
                                                    AddToList(hora.HorasExtra.ToString().Replace(",", ""));
                                                    AddToList(hora.ImportePagado.ToString(FormatoDecimales).Replace(",", ""));
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            // Retirement data writes TotalUnaExhibicion, TotalParcialidad and
                            // MontoDiario only when non-zero, and always writes both income
                            // amounts.
                            if (nomina.Percepciones.JubilacionPensionRetiro != null)
                            {
                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(FormatoDecimales).Replace(",", ""));
                                }

                                if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(FormatoDecimales).Replace(",", ""));
                                }

                                if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                {
                                    AddToList(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(FormatoDecimales).Replace(",", ""));
                                }

                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(FormatoDecimales).Replace(",", ""));
                                AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(FormatoDecimales).Replace(",", ""));
                            }

                            // Separation data writes all five values unconditionally.
                            // NumAñosServicio uses the raw ToString, while the amounts use
                            // FormatoDecimales.
                            if (nomina.Percepciones.SeparacionIndemnizacion != null)
                            {
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(FormatoDecimales).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(FormatoDecimales).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(FormatoDecimales).Replace(",", ""));
                                AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(FormatoDecimales).Replace(",", ""));
                            }
                        }

                        // Deduction totals are skipped when zero. Each deduction writes
                        // TipoDeduccion through ToString, then Clave and Concepto if non-empty,
                        // then its Importe always.
                        if (nomina.Deducciones != null)
                        {
                            if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                            {
                                AddToList(nomina.Deducciones.TotalOtrasDeducciones.ToString(FormatoDecimales).Replace(",", ""));
                            }

                            if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                            {
                                AddToList(nomina.Deducciones.TotalImpuestosRetenidos.ToString(FormatoDecimales).Replace(",", ""));
                            }

                            if (nomina.Deducciones.Deducciones != null)
                            {
                                if (nomina.Deducciones.Deducciones.Count > 0)
                                {
                                    foreach (DeduccionEntity item in nomina.Deducciones.Deducciones)
                                    {
                                        AddToList(item.TipoDeduccion.ToString());
                                        if (!String.IsNullOrEmpty(item.Clave))
                                            AddToList(item.Clave);
                                        if (!String.IsNullOrEmpty(item.Concepto))
                                            AddToList(item.Concepto);

                                        AddToList(item.Importe.ToString(FormatoDecimales).Replace(",", ""));
                                    }
                                }
                            }
                        }

                        // Each other payment writes TipoOtroPago, Clave, Concepto and Importe with
                        // no emptiness checks. SubsidioCausado and the balance-compensation values
                        // follow when those objects exist.
                        if (nomina.OtrosPagos != null)
                        {
                            if (nomina.OtrosPagos.Count > 0)
                            {
                                foreach (OtroPagoEntity item in nomina.OtrosPagos)
                                {
                                    AddToList(item.TipoOtroPago);
                                    AddToList(item.Clave);
                                    AddToList(item.Concepto);
                                    AddToList(item.Importe.ToString(FormatoDecimales).Replace(",", ""));

                                    if (item.SubsidioAlEmpleo != null)
                                        AddToList(item.SubsidioAlEmpleo.SubsidioCausado.ToString(FormatoDecimales).Replace(",", ""));

                                    if (item.CompensacionSaldosAFavor != null)
                                    {
                                        AddToList(item.CompensacionSaldosAFavor.SaldoAFavor.ToString(FormatoDecimales).Replace(",", ""));
                                        // Año goes through ToString with commas removed, so the
                                        // year never carries a group separator.
                                        AddToList(item.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                        AddToList(item.CompensacionSaldosAFavor.RemanenteSalFav.ToString(FormatoDecimales).Replace(",", ""));
                                    }
                                }
                            }
                        }

                        // Each incapacity writes its days, its type and its amount. Only the
                        // amount uses FormatoDecimales.
                        if (nomina.Incapacidades != null)
                        {
                            if (nomina.Incapacidades.Count > 0)
                            {
                                foreach (IncapacidadEntity item in nomina.Incapacidades)
                                {
                                    AddToList(item.DiasIncapacidad.ToString().Replace(",", ""));
                                    AddToList(item.TipoIncapacidad.ToString());
                                    AddToList(item.ImporteMonetario.ToString(FormatoDecimales).Replace(",", ""));
                                }
                            }
                        }
                    }
                }

                #endregion

                #region NOTARIOS PÚBLICOS

                // The notary section writes Version only when it is non-empty. It passes almost
                // every other value to AddToList with no emptiness checks.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity notariosPublicosEntity = comprobante.Complemento.NotariosPublicos;

                    if (!String.IsNullOrEmpty(notariosPublicosEntity.Version))
                        AddToList(notariosPublicosEntity.Version);

                    if (notariosPublicosEntity.DescInmuebles != null)
                    {
                        // Each property description writes its type and then ten address parts,
                        // always in the same order.
                        foreach (CFDLib.Entities.NotariosPublicosEntity.DescInmueble descInmuebles in notariosPublicosEntity.DescInmuebles)
                        {
                            AddToList(descInmuebles.TipoInmueble);
                            AddToList(descInmuebles.Calle);
                            AddToList(descInmuebles.NoExterior);
                            AddToList(descInmuebles.NoInterior);
                            AddToList(descInmuebles.Colonia);
                            AddToList(descInmuebles.Localidad);
                            AddToList(descInmuebles.Referencia);
                            AddToList(descInmuebles.Municipio);
                            AddToList(descInmuebles.Estado);
                            AddToList(descInmuebles.Pais);
                            AddToList(descInmuebles.CodigoPostal);
                        }
                    }

                    if (notariosPublicosEntity.DatosOeracion != null)
                    {
                        // NumInstrumentoNotarial and NumNotaria go through Convert.ToString. The
                        // instrument date is written as yyyy-MM-dd, and the three amounts use
                        // FormatoDecimales.
                        AddToList(Convert.ToString(notariosPublicosEntity.DatosOeracion.NumInstrumentoNotarial));
                        AddToList(notariosPublicosEntity.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        AddToList(notariosPublicosEntity.DatosOeracion.MontoOperacion.ToString(FormatoDecimales).Replace(",", ""));
                        AddToList(notariosPublicosEntity.DatosOeracion.Subtotal.ToString(FormatoDecimales).Replace(",", ""));
                        AddToList(notariosPublicosEntity.DatosOeracion.IVA.ToString(FormatoDecimales).Replace(",", ""));
                    }

                    if (notariosPublicosEntity.DatosNotario != null)
                    {
                        AddToList(notariosPublicosEntity.DatosNotario.CURP);
                        AddToList(Convert.ToString(notariosPublicosEntity.DatosNotario.NumNotaria));
                        AddToList(notariosPublicosEntity.DatosNotario.EntidadFederativa);
                        AddToList(notariosPublicosEntity.DatosNotario.Adscripcion);
                    }

                    // The seller block writes CoproSocConyugalE, then the single-seller data if
                    // present. Each co-owner then adds name parts, RFC, CURP, and Porcentaje in
                    // FormatoDecimales.
                    if (notariosPublicosEntity.DatosEnajenante != null)
                    {
                        AddToList(notariosPublicosEntity.DatosEnajenante.CoproSocConyugalE);

                        if (notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            AddToList(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.Nombre);
                            AddToList(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            AddToList(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            AddToList(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.RFC);
                            AddToList(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.CURP);
                        }

                        if (notariosPublicosEntity.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach (CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notariosPublicosEntity.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                AddToList(datosEnajenanteCopSC.Nombre);
                                AddToList(datosEnajenanteCopSC.ApellidoPaterno);
                                AddToList(datosEnajenanteCopSC.ApellidoMaterno);
                                AddToList(datosEnajenanteCopSC.RFC);
                                AddToList(datosEnajenanteCopSC.CURP);
                                AddToList(datosEnajenanteCopSC.Porcentaje.ToString(FormatoDecimales).Replace(",", ""));
                            }
                        }
                    }

                    // The buyer block matches the seller block field for field, reading the same
                    // property names from the buyer data.
                    if (notariosPublicosEntity.DatosAdquiriente != null)
                    {
                        AddToList(notariosPublicosEntity.DatosAdquiriente.CoproSocConyugalE);

                        if (notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            AddToList(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            AddToList(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            AddToList(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            AddToList(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            AddToList(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }

                        if (notariosPublicosEntity.DatosAdquiriente.DatosAdquirientesCopSC != null)
                        {
                            foreach (CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirienteCopSC in notariosPublicosEntity.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                AddToList(datosAdquirienteCopSC.Nombre);
                                AddToList(datosAdquirienteCopSC.ApellidoPaterno);
                                AddToList(datosAdquirienteCopSC.ApellidoMaterno);
                                AddToList(datosAdquirienteCopSC.RFC);
                                AddToList(datosAdquirienteCopSC.CURP);
                                AddToList(datosAdquirienteCopSC.Porcentaje.ToString(FormatoDecimales).Replace(",", ""));
                            }
                        }
                    }
                }
                #endregion

                #region SERVICIOS PARCIALES DE CONSTRUCCIÓN

                // Each partial-construction complement writes Version and NumPerLicoAut, then the
                // property's address parts when non-empty. Inmueble is dereferenced without a null
                // check, and Pais is not part of this address sequence.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    foreach (CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity servicios in comprobante.Complemento.ServiciosParciales)
                    {

                        if (!String.IsNullOrEmpty(servicios.Version))
                            AddToList(servicios.Version);
                        if (!String.IsNullOrEmpty(servicios.NumPerLicoAut))
                            AddToList(servicios.NumPerLicoAut);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Calle))
                            AddToList(servicios.Inmueble.Calle);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.NoExterior))
                            AddToList(servicios.Inmueble.NoExterior);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.NoInterior))
                            AddToList(servicios.Inmueble.NoInterior);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Colonia))
                            AddToList(servicios.Inmueble.Colonia);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Localidad))
                            AddToList(servicios.Inmueble.Localidad);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Referencia))
                            AddToList(servicios.Inmueble.Referencia);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Municipio))
                            AddToList(servicios.Inmueble.Municipio);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.Estado))
                            AddToList(servicios.Inmueble.Estado);
                        if (!String.IsNullOrEmpty(servicios.Inmueble.CodigoPostal))
                            AddToList(servicios.Inmueble.CodigoPostal);
                    }
                }

                #endregion

                #region VEHICULO USADO 

                // The used-vehicle section always writes MontoAdquisicion, MontoEnajenacion and
                // Valor with FormatoDecimales. The identifying strings between them appear only
                // when non-empty.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    CFDLib.Entities.Complementos.VehiculoUsadoEntity vehiculo = comprobante.Complemento.VehiculoUsado;
                    if (!string.IsNullOrEmpty(vehiculo.Version))
                        AddToList(vehiculo.Version);
                    AddToList(vehiculo.MontoAdquisicion.ToString(FormatoDecimales).Replace(",", ""));
                    AddToList(vehiculo.MontoEnajenacion.ToString(FormatoDecimales).Replace(",", ""));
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
                    AddToList(vehiculo.Valor.ToString(FormatoDecimales).Replace(",", ""));
                    // Customs data is written only when AduanaNumero is non-empty. AduanaFecha is
                    // then written as yyyy-MM-dd with no unset-date check, followed by Aduana when
                    // it is non-empty.
                    if (!string.IsNullOrEmpty(vehiculo.AduanaNumero))
                    {
                        if (!String.IsNullOrEmpty(vehiculo.AduanaNumero))
                            AddToList(vehiculo.AduanaNumero);

                        AddToList(vehiculo.AduanaFecha.ToString("yyyy-MM-dd"));

                        if (!String.IsNullOrEmpty(vehiculo.Aduana))
                            AddToList(vehiculo.Aduana);
                    }
                }
                #endregion

                #region Leyendas Fiscales

                // Tax legends are written only when the complement holds at least one leyenda.
                // Version.Trim() is called directly, so Version has to be non-null here.
                if (comprobante.Complemento != null &&
                     comprobante.Complemento.LeyendasFiscales != null &&
                     comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    if (!String.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                    foreach (CFDLib.Entities.Complementos.CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
                    {
                        // Each legend value is trimmed and skipped when it is null, empty or
                        // whitespace. The null test comes first so that Trim is never called on
                        // null.
                        if (leyenda.disposicionFiscal != null && !String.IsNullOrEmpty(leyenda.disposicionFiscal.Trim()))
                            AddToList(leyenda.disposicionFiscal.Trim());
                        if (leyenda.norma != null && !String.IsNullOrEmpty(leyenda.norma.Trim()))
                            AddToList(leyenda.norma.Trim());
                        if (leyenda.textoLeyenda != null && !String.IsNullOrEmpty(leyenda.textoLeyenda.Trim()))
                            AddToList(leyenda.textoLeyenda.Trim());
                    }
                }
                #endregion

                #endregion

                // The fields are joined with single pipes and wrapped in double pipes. Fields
                // "4.0", "A" and "100" give "||4.0|A|100||", and an empty list would give "||||".
                string cadenaOriginal = "||" + string.Join("|", _fields.ToArray()) + "||";
                return cadenaOriginal;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
