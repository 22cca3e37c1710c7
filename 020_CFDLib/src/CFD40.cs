/*
 * Turns a Cfd40 Comprobante object graph into one pipe-delimited string. GeneraCadena walks the
 * header, issuer, receiver, line items, tax totals and each optional complement in a fixed order
 * and hands every value that qualifies to AddToList; the result is the contents of the instance
 * list _fields, which is reset at the start and joined at the end. The order of the AddToList
 * calls is the order of the fields in the output, so moving or reordering a block changes the
 * string. Optional values are skipped under per-field rules (null, empty, zero, a document type
 * letter), and numbers use culture-sensitive "N" patterns whose comma group separators are
 * stripped. Carta porte fields are handed to GeneraCadena_CartaPorte30 at a fixed point, and the
 * local-tax block writes recomputed totals back into the input object.
 */
using CFDLib.Entities.Cfd40;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Services.Description;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Builds the chain for one Comprobante. CantidadDecimales sets the decimal places of most
        /// money fields through the "N{n}" pattern built below, while rates, quantities and several
        /// payment values use fixed patterns instead. The configuration argument is only passed on
        /// to the carta porte step. Emisor, Receptor, Conceptos with its Concepto list, Moneda and
        /// TipoDeComprobante are dereferenced without checks, so a null in any of them throws
        /// NullReferenceException before a string is produced.
        /// </summary>
        public string GeneraCadena(Entities.Cfd40.Comprobante comprobante, short CantidadDecimales, Entities.ConfiguracionEntity configuracion)
        {
            string regresa;

            // Any exception raised by the steps below reaches the caller, so a partially built
            // chain is never returned; _fields may still hold whatever was added before the
            // failure.
            try
            {
                // Builds the money format string: CantidadDecimales 2 gives "N2", so 1234.5
                // formats as "1,234.50" under a culture with comma grouping and becomes "1234.50"
                // after the Replace that follows each use. A value of 0 gives "N0" and rounds
                // money to whole units.
                var cantidadDecimalesConstruida = string.Format("N{0}", CantidadDecimales);

                // Resets the list that every AddToList call in this method feeds and that the
                // final join reads. Because it lives on the instance, each call discards the
                // previous call's fields, and two overlapping calls on the same instance would
                // write into one list.
                _fields = new List<string>();

                #region Comprobante
                // Version always opens the chain; every later header field follows in the order of
                // the calls below.
                AddToList(comprobante.Version);
                // Serie and Folio are tested only for null: a null leaves the field out, while an
                // empty string is still passed on.
                if (comprobante.Serie != null)
                    AddToList(comprobante.Serie);
                if (comprobante.Folio != null)
                    AddToList(comprobante.Folio.ToString());
                // The "s" pattern gives the culture-invariant sortable form yyyy-MM-ddTHH:mm:ss,
                // with no fractional seconds and no offset.
                AddToList(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-'));
                // FormaPago is written only when it has text and the document type is none of N, T
                // or P. The comparisons ignore case, so a lowercase "t" is excluded exactly like
                // "T".
                if (!string.IsNullOrEmpty(comprobante.FormaPago) && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    AddToList(comprobante.FormaPago);
                }
                // NoCertificado is passed without any check, so its slot is always requested
                // whatever its value.
                AddToList(comprobante.NoCertificado);
                // CondicionesDePago needs non-whitespace text and a type other than T, P or N; it
                // is trimmed first, so "  ABC " is written as "ABC".
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago))
                {
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                    {
                        AddToList(comprobante.CondicionesDePago.Trim());
                    }
                }


                // With the payment complement (RecepcionPagos) present, SubTotal uses the type's
                // default ToString instead of the CantidadDecimales pattern, so no fixed number of
                // decimals is forced; otherwise N2 would give "0.00" for a zero subtotal. Total
                // below follows the same switch.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    AddToList(comprobante.SubTotal.ToString().Replace(",",""));
                }
                else
                {
                    AddToList(comprobante.SubTotal.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                }
                    


                // Descuento is written only when positive, so a zero or negative discount leaves
                // no field at all.
                if (comprobante.Descuento > 0)
                    AddToList(comprobante.Descuento.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                // Moneda is trimmed and therefore must not be null.
                AddToList(comprobante.Moneda.Trim());

                // TipoCambio is left out when zero or less, or when Moneda is exactly "XXX"
                // (case-sensitive comparison). A rate of exactly 1 prints as "1" through N0; any
                // other rate prints with six decimals, so 17.5 becomes "17.500000".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    AddToList(comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0") : comprobante.TipoCambio.ToString("N6"));
                }

                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    // Same switch as SubTotal: default formatting with the payment complement, the
                    // CantidadDecimales pattern otherwise.
                    AddToList(comprobante.Total.ToString().Replace(",", ""));
                }
                else
                {
                    AddToList(comprobante.Total.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                
                }
                // TipoDeComprobante and ExportacionSAT are always passed, immediately after Total.
                AddToList(comprobante.TipoDeComprobante);
                AddToList(comprobante.ExportacionSAT);
                // MetodoPago is excluded only for T and P, not for N, unlike FormaPago above; it
                // also needs non-empty text.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    AddToList(comprobante.MetodoPago);
                }
                // LugarExpedicion is always passed; Confirmacion follows only when not null.
                AddToList(comprobante.LugarExpedicion);



                if (comprobante.Confirmacion != null)
                    AddToList(comprobante.Confirmacion);

                // The three period fields form a unit: all three need non-whitespace text or none
                // is written, so a period and month without a year leave the whole group out.
                if (!string.IsNullOrWhiteSpace(comprobante.PeriodicidadSAT) && !string.IsNullOrWhiteSpace(comprobante.MesesSAT) && !string.IsNullOrWhiteSpace(comprobante.AnioSAT))
                {
                    AddToList(comprobante.PeriodicidadSAT);
                    AddToList(comprobante.MesesSAT);
                    AddToList(comprobante.AnioSAT);
                }
                // Related documents contribute their TipoRelacion once and then one UUID per entry
                // in list order; a null or empty list still leaves the TipoRelacion field in
                // place.
                if (comprobante.CfdiRelacionados != null)
                {

                    AddToList(comprobante.CfdiRelacionados.TipoRelacion);
                    if (comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    {
                        if (comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                        {
                            foreach (CfdiRelacionado cfdi in comprobante.CfdiRelacionados.CfdiRelacionado)
                            {
                                AddToList(cfdi.UUID);
                            }
                        }
                    }
                }

                #endregion
                #region Emisor
                // Issuer block: Rfc, Nombre and RegimenFiscal are passed without checks, in that
                // order.
                AddToList(comprobante.Emisor.Rfc);
                AddToList(comprobante.Emisor.Nombre);
                AddToList(comprobante.Emisor.RegimenFiscal);
                // For type N the issuer's FacAtrAdquirente is never written; for other types only
                // when not null. ToUpper makes the test case-insensitive but throws if
                // TipoDeComprobante is null.
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (comprobante.Emisor.FacAtrAdquirente != null)
                    {
                        AddToList(comprobante.Emisor.FacAtrAdquirente);
                    }
                }
                #endregion
                #region Receptor
                // Receiver block: Rfc, Nombre and DomicilioFiscalReceptor are always passed, then
                // ResidenciaFiscal and NumRegIdTrib only for types other than N and only when not
                // null, and finally RegimenFiscalReceptor and UsoCFDI unconditionally.
                AddToList(comprobante.Receptor.Rfc);
                AddToList(comprobante.Receptor.Nombre);
                AddToList(comprobante.Receptor.DomicilioFiscalReceptor);
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (comprobante.Receptor.ResidenciaFiscal != null)
                    {
                        AddToList(comprobante.Receptor.ResidenciaFiscal);
                    }
                }
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (comprobante.Receptor.NumRegIdTrib != null)
                    {
                        AddToList(comprobante.Receptor.NumRegIdTrib);
                    }
                }                
                AddToList(comprobante.Receptor.RegimenFiscalReceptor);
                AddToList(comprobante.Receptor.UsoCFDI);
                #endregion
                #region Conceptos
                // Becomes true as soon as any line item, for a type other than T, enters its own
                // tax block; the condition in front of the document-level tax totals reads it
                // again.
                bool bTrasladosIguales = false;
                // Each line item emits, in order: ClaveProdServ, NoIdentificacion, Cantidad,
                // ClaveUnidad, Unidad, Descripcion, ValorUnitario, Importe, Descuento,
                // ObjetoImpuesto, item taxes, the PorCuentadeTerceros complement, customs numbers,
                // CuentaPredial and parts, with each optional one skipped under its own rule.
                foreach (Concepto concepto in comprobante.Conceptos.Concepto)
                {
                    AddToList(concepto.ClaveProdServ);
                    // NoIdentificacion, like Unidad below, is skipped for type N even when set.
                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                    {
                        if (concepto.NoIdentificacion != null)
                        {
                            AddToList(concepto.NoIdentificacion);
                        }
                    }                    
                    // Cantidad formatting depends on the complements: with RecepcionPagos or
                    // NominaEntity12 present it uses default ToString, so a quantity of 1 prints
                    // as "1"; otherwise N6 prints "1.000000", and a thousand units print as
                    // "1000.000000" once the group comma is removed.
                    if (comprobante.Complemento!=null) { 
                        if (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null)
                        {
                            AddToList(concepto.Cantidad.ToString());
                        }
                        else
                            AddToList(concepto.Cantidad.ToString("N6").Replace(",", ""));


                    }
                    else
                        AddToList(concepto.Cantidad.ToString("N6").Replace(",", ""));
                    // ClaveUnidad is always passed.
                    AddToList(concepto.ClaveUnidad);
                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                    {
                        if (concepto.Unidad != null)
                        {
                            AddToList(concepto.Unidad);
                        }
                    }
                    // Descripcion is always passed; ValorUnitario then follows the same complement
                    // rule as Cantidad, default form with payment or payroll data and six decimals
                    // otherwise.
                    AddToList(concepto.Descripcion);
                    if (comprobante.Complemento != null)
                    {
                        if(comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null)
                        {
                            AddToList(concepto.ValorUnitario.ToString().Replace(",", ""));
                        }
                        else
                            AddToList(concepto.ValorUnitario.ToString("N6").Replace(",", ""));
                    }
                    else
                        AddToList(concepto.ValorUnitario.ToString("N6").Replace(",", ""));

                    // Importe switches to default formatting only for the payment complement;
                    // payroll documents keep the CantidadDecimales pattern here, unlike Cantidad
                    // and ValorUnitario.
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        AddToList(concepto.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        AddToList(concepto.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));

                    }
                    // Item Descuento appears only when positive; ObjetoImpuesto is always written
                    // right after it.
                    if (concepto.Descuento > 0)
                        AddToList(concepto.Descuento.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                    AddToList(concepto.ObjetoImpuesto);

                    #region Impuestos

                    // Item taxes are skipped entirely for type T, compared without regard to case.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) !=0)
                    {
                        // The block runs when Impuestos exists and either list has at least one
                        // entry; when Traslados or Retenciones is present its inner list must be
                        // non-null, because Count is read without a check.
                        if (concepto.Impuestos!=null)
                        if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0 || concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            // Marks that an item produced a tax block, before any of its tax
                            // fields are written.
                            bTrasladosIguales = true;
                            if (concepto.Impuestos.Traslados != null)
                                foreach (Traslado tra in concepto.Impuestos.Traslados.Traslado)
                                {
                                    // Per transfer: Base only if positive, then Impuesto and
                                    // TipoFactor. TasaOCuota is dropped only when it is zero or
                                    // less and TipoFactor is exactly "Exento". Importe needs a
                                    // positive value or TipoFactor "Tasa" and is never written for
                                    // "Exento". An Exento line with rate 0 writes Base, Impuesto
                                    // and "Exento"; a Tasa line with rate 0 and amount 0 adds
                                    // "0.000000" and, under N2, "0.00". These comparisons are
                                    // case-sensitive.
                                    if (tra.Base > 0)
                                        AddToList(tra.Base.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                    AddToList(tra.Impuesto);
                                    AddToList(tra.TipoFactor);
                                    if (tra.TasaOCuota > 0 || tra.TipoFactor != "Exento")
                                        AddToList(tra.TasaOCuota.ToString("N6").Replace(",", ""));
                                    if(tra.Importe>0|| tra.TipoFactor == "Tasa") { 
                                    if(tra.TipoFactor!="Exento")
                                    AddToList(tra.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                    }
                                }

                            // Each item withholding always writes all five values in the order
                            // Base, Impuesto, TipoFactor, rate, Importe.
                            if (concepto.Impuestos.Retenciones != null)
                                foreach (Retencion ret in concepto.Impuestos.Retenciones.Retencion)
                                {
                                    AddToList(ret.Base.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                    AddToList(ret.Impuesto);
                                    AddToList(ret.TipoFactor);
                                    // The rate is printed with N6 and then stripped of trailing
                                    // zeros, so 0.04 goes "0.040000" to "0.04", while 0.106667
                                    // keeps all six digits.
                                    AddToList(ret.TasaOCuota.ToString("N6").Replace(",", "").TrimEnd('0'));
                                    AddToList(ret.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }

                        }
                    }

                    #endregion
                    // Third-party data: each text value is written only when non-empty, in the
                    // order Version, RFC, Nombre, fiscal address, customs data, parts, property
                    // account and taxes.
                    if(concepto.ComplementoConcepto != null)
                    {
                        if (concepto.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            var porCuenta = concepto.ComplementoConcepto.PorCuentadeTerceros;
                            //Llenado de la cadena
                            if(!string.IsNullOrEmpty(porCuenta.Version))
                            {
                                AddToList(porCuenta.Version);
                            }
                            if(!String.IsNullOrEmpty(porCuenta.RFC))
                            {
                                AddToList(porCuenta.RFC);
                            }
                            if (!String.IsNullOrEmpty(porCuenta.Nombre))
                            {
                                AddToList(porCuenta.Nombre);
                            }
                            //Informacion Fiscal
                            if(porCuenta.InformacionFiscalTercero != null)
                            {
                                // Address parts follow in fixed order from Calle to CodigoPostal,
                                // each omitted when null or empty; there is no trimming or space
                                // collapsing here, unlike the foreign-trade addresses further
                                // down.
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Calle))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Calle);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.NoExterior))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.NoExterior);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.NoInterior))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.NoInterior);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Colonia))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Colonia);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Localidad))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Localidad);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Referencia))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Referencia);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Municipio))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Municipio);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Estado))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Estado);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.Pais))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.Pais);
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionFiscalTercero.CodigoPostal))
                                {
                                    AddToList(porCuenta.InformacionFiscalTercero.CodigoPostal);
                                }
                            }
                            //Informacion Aduanera Tercero
                            if(porCuenta.InformacionAduanera != null)
                            {
                                if (!String.IsNullOrEmpty(porCuenta.InformacionAduanera.Numero))
                                {
                                    AddToList(porCuenta.InformacionAduanera.Numero);
                                }
                                // A default DateTime counts as unset, so the customs date is
                                // written only when it has been assigned, and then as yyyy-MM-dd.
                                if(porCuenta.InformacionAduanera.Fecha != new DateTime())
                                {
                                    AddToList(porCuenta.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                }
                                if (!String.IsNullOrEmpty(porCuenta.InformacionAduanera.Aduana))
                                {
                                    AddToList(porCuenta.InformacionAduanera.Aduana);
                                }
                            }

                            // Lista de parte
                            if (porCuenta.Parte != null)
                            {
                                if(porCuenta.Parte.Count > 0)  
                                {
                                    // For the third-party complement only the customs entries of
                                    // each part are written, not the part keys, quantities or
                                    // amounts; a part whose customs list is null contributes
                                    // nothing.
                                    foreach (Entities.Complementos.PagoTerceros.CLS_Parte part in porCuenta.Parte)
                                    {
                                        if(part.InformacionAduanera != null)
                                        {
                                            foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera info in part.InformacionAduanera)
                                            {
                                                if (!String.IsNullOrEmpty(info.Numero))
                                                {
                                                    AddToList(info.Numero);
                                                }
                                                // The same default-date rule applies to each part's
                                                // customs entries.
                                                if (info.Fecha != new DateTime())
                                                {
                                                    AddToList(info.Fecha.ToString("yyyy-MM-dd"));
                                                }
                                                if (!String.IsNullOrEmpty(info.Aduana))
                                                {
                                                    AddToList(info.Aduana);
                                                }
                                            }
                                        }
                                        
                                    }
                                }
                            }


                            //Cuenta Predial
                            if(porCuenta.CuentaPredial != null)
                            {
                                // The property account number is written only when non-empty.
                                if(!String.IsNullOrEmpty(porCuenta.CuentaPredial.Numero))
                                {
                                    AddToList(porCuenta.CuentaPredial.Numero);
                                }
                            }

                            //Impuestos 
                            if(porCuenta.Impuestos != null)
                            {
                                if (porCuenta.Impuestos.Retenciones != null)
                                {
                                    // Third-party withholdings write the name of the
                                    // enumImpuestoRetencion member matching Impuesto rather than a
                                    // number; Enum.GetName returns null for a value that has no
                                    // member. Importe follows with the CantidadDecimales pattern.
                                    foreach(Entities.Complementos.PagoTerceros.CLS_Retencion ret in porCuenta.Impuestos.Retenciones)
                                    {
                                        AddToList(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), ret.Impuesto));
                                        AddToList(ret.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                    }
                                }
                                if (porCuenta.Impuestos.Traslados != null)
                                {
                                    // Third-party transfers write Impuesto when non-empty and Tasa
                                    // and Importe only when positive. Tasa uses the
                                    // CantidadDecimales pattern rather than N6, so a rate of
                                    // 0.1234 prints "0.12" under N2.
                                    foreach(Entities.Complementos.PagoTerceros.CLS_Traslado tras in porCuenta.Impuestos.Traslados)
                                    {
                                        if(!String.IsNullOrEmpty(tras.Impuesto))
                                        {
                                            AddToList(tras.Impuesto);
                                        }
                                        if (tras.Tasa > 0 )
                                        {
                                            AddToList(tras.Tasa.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                        }
                                        if (tras.Importe > 0 )
                                        {
                                            AddToList(tras.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                        }

                                    }
                                }
                            }
                        }
                    }
                    // Each customs entry writes NumeroPedimento with each pair of spaces replaced
                    // by one in a single pass, so four consecutive spaces become two; a null
                    // NumeroPedimento throws.
                    if(concepto.InformacionAduanera != null)
                    {
                        if(concepto.InformacionAduanera.Count > 0)
                        {
                            foreach(Entities.Cfd40.InformacionAduanera info in concepto.InformacionAduanera)
                            {
                                AddToList(info.NumeroPedimento.Replace("  ", " "));
                            }
                        }
                    }
                    // CuentaPredial.Numero is passed without a null or empty check once the object
                    // exists.
                    if(concepto.CuentaPredial != null)
                    {
                        AddToList(concepto.CuentaPredial.Numero);
                    }
                    if(concepto.Parte != null )
                    {
                        if (concepto.Parte.Count > 0)
                        {
                            // Each part writes ClaveProdServ, NoIdentificacion when not null,
                            // Cantidad, Unidad when not null, Descripcion, then ValorUnitario and
                            // Importe only when positive, and finally its customs numbers.
                            foreach(Entities.Cfd40.Parte part in concepto.Parte)
                            {
                                AddToList(part.ClaveProdServ);
                                if(part.NoIdentificacion != null)
                                {
                                    AddToList(part.NoIdentificacion);
                                }
                                // Part quantities use "N6" with group separators stripped, like
                                // the line-item quantity.
                                AddToList(part.Cantidad.ToString("N6").Replace(",", ""));
                                if (part.Unidad != null)
                                {
                                    AddToList(part.Unidad);
                                }
                                AddToList(part.Descripcion);
                                // A zero ValorUnitario or Importe leaves the field out entirely
                                // instead of printing "0.00".
                                if(part.ValorUnitario > 0)
                                {
                                    AddToList(part.ValorUnitario.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                                if (part.Importe > 0)
                                {
                                    AddToList(part.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                                if(part.InformacionAduanera != null)
                                {
                                    if (part.InformacionAduanera.Count > 0)
                                    {
                                        // Part customs numbers get the same one-pass double-space
                                        // reduction as the item-level ones.
                                        foreach (Entities.Cfd40.InformacionAduanera info in part.InformacionAduanera)
                                        {
                                            AddToList(info.NumeroPedimento.Replace("  ", " "));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion
                #region Impuestos totales
                // Document-level totals are written for any type other than T; for T they also
                // require bTrasladosIguales to be false.
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 || !bTrasladosIguales)
                {
                    if (comprobante.Impuestos != null)
                    {
                        // At least one withholding or one transfer must sit in a non-null list;
                        // otherwise no total of either kind is written, TotalImpuestosRetenidos
                        // included.
                        if ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))
                        {
                            if (comprobante.Impuestos.Retenciones != null)
                            {
                                // Document withholdings write only Impuesto and Importe per entry,
                                // without the Base, TipoFactor and rate that the item level
                                // writes.
                                foreach (Retencion ret in comprobante.Impuestos.Retenciones.Retencion)
                                {
                                    AddToList(ret.Impuesto);
                                    AddToList(ret.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                            }
                            // TotalImpuestosRetenidos sits between the withholding list and the
                            // transfer list and appears only when positive.
                            if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                                AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                            if (comprobante.Impuestos.Traslados != null)
                            {
                                foreach (Traslado trasl in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    // Each document transfer always writes Base, unlike the item
                                    // level where Base must be positive. TasaOCuota and Importe
                                    // share one test and are both dropped only for a non-positive
                                    // rate with TipoFactor exactly "Exento".
                                    AddToList(trasl.Base.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                    AddToList(trasl.Impuesto);
                                    AddToList(trasl.TipoFactor);
                                    if (trasl.TasaOCuota > 0 || trasl.TipoFactor != "Exento")
                                        AddToList(trasl.TasaOCuota.ToString("N6").Replace(",", ""));
                                    if (trasl.TasaOCuota > 0 || trasl.TipoFactor != "Exento")
                                        AddToList(trasl.Importe.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                            }
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                bool todoPositivo = true;
                                foreach (Traslado tras in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    if (tras.TipoFactor == "Exento")
                                        todoPositivo = false;
                                    else
                                    {
                                        todoPositivo = true;
                                        break;
                                    }
                                }
                                if (todoPositivo)
                                    AddToList(comprobante.Impuestos.TotalImpuestosTraslados.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                            }
                        }
                    }
                }
                #endregion
                #region Impuestos locales
                // Local taxes: both totals are recomputed from the entries and stored back into
                // the input object, replacing whatever TotaldeRetenciones and TotaldeTraslados
                // held, so the caller sees the new values after this call.
                if (comprobante.Complemento!=null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    // Only entries with a non-empty ImpLocRetenido and a positive Importe count:
                    // withholdings of 30, 20 and 0 give a total of 50, printed later as "50.00".
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0.0;
                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null)
                    {
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            foreach (CFDLib.Entities.RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                if (String.IsNullOrEmpty(retencion.ImpLocRetenido))
                                {
                                    continue;
                                }
                                if (retencion.Importe <= 0)
                                {
                                    continue;
                                }
                                comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones += retencion.Importe;
                            }
                        }
                    }

                    // The transfer total uses the same filter on ImpLocTrasladado and Importe.
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0.0;
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null)
                    {
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (CFDLib.Entities.TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                if (String.IsNullOrEmpty(traslado.ImpLocTrasladado))
                                {
                                    continue;
                                }
                                if (traslado.Importe <= 0)
                                {
                                    continue;
                                }
                                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados += traslado.Importe;
                            }
                        }
                    }

                    if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones == null && comprobante.Complemento.ImpuestosLocales.TotaldeTraslados == null) { }
                    else
                    {
                        // Version comes first, then the two recomputed totals, then the detail
                        // lines. Every amount and rate in this block uses a fixed N2 pattern,
                        // whatever CantidadDecimales is.
                        AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                        {
                            double totalRet = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value;
                            AddToList(totalRet.ToString("N2").Replace(",",""));

                            
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                        {
                            double totalTras = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value;
                            AddToList(totalTras.ToString("N2").Replace(",", ""));                            
                        }

                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null)
                        {
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                // Detail lines apply the same skip filter as the totals, so the
                                // printed entries add up to the printed total. Each writes name,
                                // rate and amount; a rate of 3 prints "3.00".
                                foreach (CFDLib.Entities.RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    if (string.IsNullOrEmpty(retencion.ImpLocRetenido))
                                        continue;
                                    if (retencion.Importe <= 0)
                                        continue;
                                    AddToList(retencion.ImpLocRetenido);
                                    double tasa = retencion.TasadeRetencion;
                                    AddToList(tasa.ToString("N2").Replace(",", ""));
                                    double importe = retencion.Importe;
                                    AddToList(importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }

                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null)
                        {
                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                // Transfers repeat the withholding layout and come after all
                                // withholdings.
                                foreach (CFDLib.Entities.TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    if (string.IsNullOrEmpty(traslado.ImpLocTrasladado))
                                        continue;
                                    if (traslado.Importe <= 0)
                                        continue;
                                    AddToList(traslado.ImpLocTrasladado);
                                    double tasa = traslado.TasadeTraslado;
                                    AddToList(tasa.ToString("N2").Replace(",", ""));
                                    double importe = traslado.Importe;
                                    AddToList(importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }                    
                    }                    
                }
                #endregion
                if (comprobante.ComplementoDetallista != null)
                {
                    if (comprobante.ComplementoDetallista.amountTotalAmount!=0 && comprobante.ComplementoDetallista.amountTotalAmount != 0) {                        
                        // Inside the retail complement, referenceDate (as yyyy-MM-dd),
                        // amountTotalAmount and amountOfTotalAllowanceCharge are always written;
                        // the text fields appear only when non-empty, in the order shown.
                        ComplementoDetallista comple = comprobante.ComplementoDetallista;
                        //Cadena Original
                        if (!string.IsNullOrEmpty(comple.documentStructureVersion))
                            AddToList(comple.documentStructureVersion);
                        if (!string.IsNullOrEmpty(comple.referenceIdentification))
                            AddToList(comple.referenceIdentification);
                        AddToList(comple.referenceDate.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(comple.glnBuyer))
                            AddToList(comple.glnBuyer);
                        if (!string.IsNullOrEmpty(comple.glnOfSeller))
                            AddToList(comple.glnOfSeller);
                        if (!string.IsNullOrEmpty(comple.alternatePartyIdentification))
                            AddToList(comple.alternatePartyIdentification);

                        // The amounts here use the CantidadDecimales pattern.
                        AddToList(comple.amountTotalAmount.ToString(cantidadDecimalesConstruida).Replace(",", ""));

                        if (!string.IsNullOrEmpty(comple.specialServicesTypeOfTotalAllowanceCharge))
                            AddToList(comple.specialServicesTypeOfTotalAllowanceCharge);

                        AddToList(comple.amountOfTotalAllowanceCharge.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                    }
                }
                #region Complemento de Pago


                // Payment complement: written only when RecepcionPagos has a non-null, non-empty
                // Pagos list. In that case Totales is dereferenced without a check and must be
                // set.
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.RecepcionPagos != null)
                    {
                        if (comprobante.Complemento.RecepcionPagos.Pagos != null)
                        {
                            if (comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                            {
                                if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Version);
                                }

                                // A first pass over all payments' taxes sets tasaCero when any
                                // transfer has TipoFactor "tasa" in any letter case and a
                                // TasaOCuota of exactly 0; a null TipoFactor there throws. The
                                // flag only affects the zero-rate total further down.
                                bool tasaCero = false;
                                if (comprobante.Complemento.RecepcionPagos.Pagos != null)
                                {
                                    foreach (var pg in comprobante.Complemento.RecepcionPagos.Pagos)
                                    {
                                        if (pg.Impuestos != null)
                                        {
                                            foreach (var im in pg.Impuestos)
                                            {
                                                if (im != null)
                                                {
                                                    if (im.Traslados != null)
                                                    {
                                                        if (im.Traslados.Count > 0)
                                                        {
                                                            foreach (var trl in im.Traslados)
                                                            {
                                                                if (trl.TipoFactor.ToLower() == "tasa")
                                                                {
                                                                    if (trl.TasaOCuota == 0)
                                                                    {
                                                                        tasaCero = true;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                    }
                                }
                                //cadena original
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA > 0)
                                {
                                    // Each payment total is written only when positive, in the
                                    // fixed order TotalRetencionesIVA, ISR, IEPS, then the base
                                    // and tax pairs for IVA16, IVA8 and IVA0,
                                    // TotalTrasladosBaseIVAExento and MontoTotalPagos. Trim only
                                    // removes spaces around the formatted number.
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16 > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16 > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8 > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8 > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0 > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                // The IVA0 tax total is the one exception to the positive rule: it
                                // is also written when tasaCero was set, so a payment with a Tasa
                                // transfer at rate 0 forces "0.00" here under N2 even though the
                                // total is zero.
                                if ((comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0 > 0) | tasaCero)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }
                                if (comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos > 0)
                                {
                                    AddToList(comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                }

                                // Second pass: each payment writes its own fields, then its
                                // related documents, then its own taxes. Every text field is
                                // skipped when null or empty, and FechaPago is passed as stored,
                                // without reformatting.
                                foreach (var pg in comprobante.Complemento.RecepcionPagos.Pagos)
                                {
                                    if (!string.IsNullOrEmpty(pg.FechaPago))
                                    {
                                        AddToList(pg.FechaPago);
                                    }
                                    if (!string.IsNullOrEmpty(pg.FormaDePagoP))
                                    {
                                        AddToList(pg.FormaDePagoP);
                                    }
                                    if (!string.IsNullOrEmpty(pg.MonedaP))
                                    {
                                        AddToList(pg.MonedaP);
                                    }
                                    // TipoCambioP is normalised: exactly "1" or "1.000000" become
                                    // "1"; anything else is parsed with Convert.ToDecimal in the
                                    // current culture and printed with six decimals, so "17.25"
                                    // becomes "17.250000". Text that does not parse throws
                                    // FormatException.
                                    if (!string.IsNullOrEmpty(pg.TipoCambioP))
                                    {
                                        if (pg.TipoCambioP == "1.000000" || pg.TipoCambioP == "1")
                                        {
                                            AddToList("1");
                                        }
                                        else
                                        {
                                            AddToList(Convert.ToDecimal(pg.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                                        }
                                    }
                                    // Monto arrives as text, is parsed the same way and is printed
                                    // with CantidadDecimales, so "1500" becomes "1500.00" under
                                    // N2.
                                    if (!string.IsNullOrEmpty(pg.Monto))
                                    {
                                        AddToList(Convert.ToDecimal(pg.Monto).ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                    }
                                    // Bank and chain fields follow in a fixed order, from
                                    // NumOperacion to SelloPago, each only when non-empty.
                                    if (!string.IsNullOrEmpty(pg.NumOperacion))
                                    {
                                        AddToList(pg.NumOperacion);
                                    }
                                    if (!string.IsNullOrEmpty(pg.RfcEmisorCtaOrd))
                                    {
                                        AddToList(pg.RfcEmisorCtaOrd);
                                    }
                                    if (!string.IsNullOrEmpty(pg.NomBancoOrdExt))
                                    {
                                        AddToList(pg.NomBancoOrdExt);
                                    }
                                    if (!string.IsNullOrEmpty(pg.CtaOrdenante))
                                    {
                                        AddToList(pg.CtaOrdenante);
                                    }
                                    if (!string.IsNullOrEmpty(pg.RfcEmisorCtaBen))
                                    {
                                        AddToList(pg.RfcEmisorCtaBen);
                                    }
                                    if (!string.IsNullOrEmpty(pg.CtaBeneficiario))
                                    {
                                        AddToList(pg.CtaBeneficiario);
                                    }
                                    if (!string.IsNullOrEmpty(pg.TipoCadPago))
                                    {
                                        AddToList(pg.TipoCadPago);
                                    }
                                    if (!string.IsNullOrEmpty(pg.CertPago))
                                    {
                                        AddToList(pg.CertPago);
                                    }
                                    if (!string.IsNullOrEmpty(pg.CadPago))
                                    {
                                        AddToList(pg.CadPago);
                                    }
                                    if (!string.IsNullOrEmpty(pg.SelloPago))
                                    {
                                        AddToList(pg.SelloPago);
                                    }
                                    // Related documents write IdDocumento, Serie, Folio, MonedaDR,
                                    // exchange rate, NumParcialidad and the three balance amounts,
                                    // each only when its text is non-empty.
                                    if (pg.Documentos != null)
                                    {
                                        foreach (var doc in pg.Documentos)
                                        {
                                            if (!string.IsNullOrEmpty(doc.IdDocumento))
                                            {
                                                AddToList(doc.IdDocumento);
                                            }
                                            if (!string.IsNullOrEmpty(doc.Serie))
                                            {
                                                AddToList(doc.Serie);
                                            }
                                            if (!string.IsNullOrEmpty(doc.Folio))
                                            {
                                                AddToList(doc.Folio);
                                            }
                                            if (!string.IsNullOrEmpty(doc.MonedaDR))
                                            {
                                                AddToList(doc.MonedaDR);
                                            }
                                            // The document exchange rate uses the same "1"
                                            // shortcut and six-decimal parsing as the payment
                                            // rate.
                                            if (!string.IsNullOrEmpty(doc.TipoCambioDR))
                                            {
                                                if (doc.TipoCambioDR == "1.000000" || doc.TipoCambioDR == "1")
                                                {
                                                    AddToList("1");
                                                }
                                                else
                                                {
                                                    AddToList(Convert.ToDecimal(doc.TipoCambioDR).ToString("N6").Replace(",", "").Trim());

                                                }
                                            }
                                            if (!string.IsNullOrEmpty(doc.NumParcialidad))
                                            {
                                                AddToList(doc.NumParcialidad);
                                            }
                                            // ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are
                                            // parsed from text and reformatted with
                                            // CantidadDecimales; "999.5" gives "999.50" under N2.
                                            if (!string.IsNullOrEmpty(doc.ImpSaldoAnt))
                                            {
                                                AddToList(Convert.ToDecimal(doc.ImpSaldoAnt).ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                            }
                                            if (!string.IsNullOrEmpty(doc.ImpPagado))
                                            {
                                                AddToList(Convert.ToDecimal(doc.ImpPagado).ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                            }
                                            if (!string.IsNullOrEmpty(doc.ImpSaldoInsoluto))
                                            {
                                                AddToList(Convert.ToDecimal(doc.ImpSaldoInsoluto).ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                            }
                                            // ObjetoImpDR is always written when present; document
                                            // taxes follow only when it is exactly "02" and
                                            // ImpuestosDR is set.
                                            if (!string.IsNullOrEmpty(doc.ObjetoImpDR))
                                            {
                                                AddToList(doc.ObjetoImpDR);
                                                if (doc.ObjetoImpDR == "02" & doc.ImpuestosDR != null)//Solo si tiene impuestos
                                                {
                                                    if (doc.ImpuestosDR.Retenciones != null)
                                                    {
                                                        // Document withholdings write all five values;
                                                        // unlike item withholdings, the N6 rate keeps its
                                                        // trailing zeros, so 0.04 prints "0.040000".
                                                        foreach (var ret in doc.ImpuestosDR.Retenciones.Retencion)
                                                        {
                                                            AddToList(ret.Base.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                                            AddToList(ret.Impuesto);
                                                            AddToList(ret.TipoFactor);
                                                            AddToList(ret.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                            AddToList(ret.Importe.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                                        }
                                                    }
                                                    if (doc.ImpuestosDR.Traslados != null)
                                                    {
                                                        // Document transfers print Base and Importe with six
                                                        // decimals whatever CantidadDecimales is, so a base
                                                        // of 100 prints "100.000000". The rate is written
                                                        // when positive, or when TipoFactor is "tasa" in any
                                                        // case with a zero rate; an Exento transfer with no
                                                        // rate leaves it out.
                                                        foreach (var tra in doc.ImpuestosDR.Traslados.Traslado)
                                                        {
                                                            AddToList(tra.Base.ToString("N6").Replace(",", "").Trim());
                                                            AddToList(tra.Impuesto);
                                                            AddToList(tra.TipoFactor);
                                                            if ((tra.TasaOCuota > 0)|| (tra.TipoFactor.ToLower() == "tasa" && tra.TasaOCuota == 0))
                                                            {
                                                                AddToList(tra.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                            }
                                                            if((tra.Importe >= 0)|| (tra.TipoFactor.ToLower() == "tasa" && tra.TasaOCuota==0 && tra.Importe==0))
                                                            AddToList(tra.Importe.ToString("N6").Replace(",", "").Trim());
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    // Payment-level taxes come after all related documents of the
                                    // same payment; null entries in the list are skipped.
                                    if (pg.Impuestos != null)
                                    {
                                        foreach (var ip in pg.Impuestos)
                                        {
                                            if (ip != null)
                                            {
                                                if (ip.Retenciones != null)
                                                {
                                                    // Payment withholdings write only Impuesto and
                                                    // Importe, the amount with CantidadDecimales.
                                                    foreach (var ret in ip.Retenciones)
                                                    {
                                                        AddToList(ret.Impuesto);
                                                        AddToList(ret.Importe.ToString(cantidadDecimalesConstruida).Replace(",", "").Trim());
                                                    }
                                                }
                                                if (ip.Traslados != null)
                                                {
                                                    foreach (var tra in ip.Traslados)
                                                    {
                                                        // Payment transfers print Base with six decimals,
                                                        // then Impuesto and TipoFactor, and the rate under
                                                        // the same test as at document level.
                                                        AddToList(tra.Base.ToString("N6").Replace(",", "").Trim());
                                                        AddToList(tra.Impuesto);
                                                        AddToList(tra.TipoFactor);
                                                        if ((tra.TasaOCuota > 0) || (tra.TipoFactor.ToLower() == "tasa" && tra.TasaOCuota == 0))
                                                        {
                                                            AddToList(tra.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                        }
                                                        // The payment-level Importe is left out when zero
                                                        // unless the transfer is a "tasa" at rate 0: a Tasa
                                                        // transfer with rate 0 and amount 0 prints
                                                        // "0.000000" for both rate and amount, while an
                                                        // Exento one with rate and amount 0 prints neither.
                                                        if((tra.Importe > 0)||(tra.TipoFactor.ToLower() == "tasa" && tra.TasaOCuota == 0 && tra.Importe==0))
                                                        AddToList(tra.Importe.ToString("N6").Replace(",", "").Trim());
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion
                #region Comercio exterior
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ComercioExterior != null)
                    {
                        // One regex collapses every run of two or more spaces to a single space;
                        // applied after Trim, "A   B " becomes "A B". It is built once and reused
                        // for all foreign-trade entries.
                        System.Text.RegularExpressions.RegexOptions options = System.Text.RegularExpressions.RegexOptions.None;
                        System.Text.RegularExpressions.Regex regEx = new System.Text.RegularExpressions.Regex("[ ]{2,}", options);
                        // Each foreign-trade entry writes header values, issuer, owner, receiver
                        // and recipient, then its goods. Emisor, Receptor, Destinatario, each of
                        // their Domicilio objects and the Mercancias list are dereferenced without
                        // checks and must be set.
                        foreach (var ce in comprobante.Complemento.ComercioExterior)
                        {
                            if (!String.IsNullOrEmpty(ce.Version))
                            {
                                AddToList(ce.Version);
                            }
                            if (!string.IsNullOrEmpty(ce.MotivoTraslado))
                            {
                                AddToList(ce.MotivoTraslado);
                            }
                            if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                            {
                                AddToList(ce.ClaveDePedimento);
                            }
                            // CertificadoOrigen is written through ToString whenever it is not
                            // null, whatever its value.
                            if (ce.CertificadoOrigen != null)
                            {
                                AddToList(ce.CertificadoOrigen.ToString());
                            }
                            if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                            {
                                AddToList(ce.NumCertificadoOrigen);
                            }
                            if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                            {
                                AddToList(ce.NumeroExportadorConfiable);
                            }
                            if (!string.IsNullOrEmpty(ce.Incoterm))
                            {
                                AddToList(ce.Incoterm);
                            }
                            if (!string.IsNullOrEmpty(ce.Observaciones))
                            {
                                AddToList(ce.Observaciones);
                            }
                            // TipoCambioUSD uses default ToString and is skipped at 0, while
                            // TotalUSD is always written with two decimals, so 1250.5 prints
                            // "1250.50".
                            if (ce.TipoCambioUSD != 0)
                            {
                                AddToList(ce.TipoCambioUSD.ToString());
                            }
                            AddToList(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());
                            // Informacion del emisor
                            if (!String.IsNullOrEmpty(ce.Emisor.Curp))
                            {
                                AddToList(ce.Emisor.Curp);
                            }
                            // Domicilio emisor
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Calle))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Calle.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroExterior))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.NumeroExterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroInterior))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.NumeroInterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Colonia))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Colonia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Localidad))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Localidad.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Referencia))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Referencia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Municipio))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Municipio.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Estado))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Estado.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Pais))
                            {
                                AddToList(regEx.Replace(ce.Emisor.Domicilio.Pais.Trim(), " "));
                            }
                            // Postal codes are written as stored, without trimming or space
                            // collapsing, here and in the receiver and recipient addresses.
                            if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.CodigoPostal))
                            {
                                AddToList(ce.Emisor.Domicilio.CodigoPostal);
                            }

                            //Informacion del propietario
                            if (ce.Propietario != null)
                            {
                                // The owner block is written only when the owner exists and
                                // PropietarioNumRegIdTrib is not the empty string; within it each
                                // of the two values still needs non-empty text.
                                if (ce.Propietario.PropietarioNumRegIdTrib != "")
                                {
                                    if (!string.IsNullOrEmpty(ce.Propietario.PropietarioNumRegIdTrib))
                                    {
                                        AddToList(ce.Propietario.PropietarioNumRegIdTrib);
                                    }
                                    if (!string.IsNullOrEmpty(ce.Propietario.ResidenciaFiscal))
                                    {
                                        AddToList(ce.Propietario.ResidenciaFiscal);
                                    }
                                }
                            }

                            //Informacion del receptor
                            if (!String.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                            {
                                // Receiver NumRegIdTrib comes before its address, which follows
                                // the same trim and collapse rules as the issuer's.
                                AddToList(ce.Receptor.NumRegIdTrib);
                            }
                            // Domicilio receptor
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Calle))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Calle.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroExterior))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.NumeroExterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroInterior))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.NumeroInterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Colonia))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Colonia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Localidad))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Localidad.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Referencia))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Referencia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Municipio))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Municipio.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Estado))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Estado.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Pais))
                            {
                                AddToList(regEx.Replace(ce.Receptor.Domicilio.Pais.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.CodigoPostal))
                            {
                                AddToList(ce.Receptor.Domicilio.CodigoPostal);
                            }

                            //Informacion del destinatario
                            if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                            {
                                // The recipient writes NumRegIdTrib and then Nombre, which goes
                                // through the same trim and space collapsing as its address parts.
                                AddToList(ce.Destinatario.NumRegIdTrib);
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Nombre.Trim(), " "));
                            }
                            // Domicilio destinatario
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Calle))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Calle.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Colonia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Localidad.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Referencia.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Municipio.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Estado))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Estado.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Pais))
                            {
                                AddToList(regEx.Replace(ce.Destinatario.Domicilio.Pais.Trim(), " "));
                            }
                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.CodigoPostal))
                            {
                                AddToList(ce.Destinatario.Domicilio.CodigoPostal);
                            }

                            // Goods: NoIdentificacion and FraccionArancelaria when non-empty,
                            // CantidadAduana and ValorUnitarioAduana in default ToString form only
                            // when nonzero, UnidadAduana when non-empty, and ValorDolares always
                            // with two decimals.
                            foreach (var merc in ce.Mercancias)
                            {
                                //Informacion de mercancias
                                if (!string.IsNullOrEmpty(merc.NoIdentificacion))
                                {
                                    AddToList(merc.NoIdentificacion);
                                }
                                if (!string.IsNullOrEmpty(merc.FraccionArancelaria))
                                {
                                    AddToList(merc.FraccionArancelaria);
                                }
                                if (merc.CantidadAduana != 0)
                                {
                                    AddToList(merc.CantidadAduana.ToString().Replace(",", "").Trim());
                                }
                                if (!string.IsNullOrEmpty(merc.UnidadAduana))
                                {
                                    AddToList(merc.UnidadAduana);
                                }
                                if (merc.ValorUnitarioAduana != 0)
                                {
                                    AddToList(merc.ValorUnitarioAduana.ToString());
                                }
                                AddToList(merc.ValorDolares.ToString("N2").Replace(",", "").Trim());
                                // Descripciones especificas
                                foreach (var dsc in merc.DescripcionesEspecificas)
                                {
                                    if (!string.IsNullOrEmpty(dsc.Marca))
                                    {
                                        AddToList(dsc.Marca);
                                    }
                                    if (!string.IsNullOrEmpty(dsc.Modelo))
                                    {
                                        AddToList(dsc.Modelo);
                                    }
                                    if (!string.IsNullOrEmpty(dsc.SubModelo))
                                    {
                                        AddToList(dsc.SubModelo);
                                    }
                                    if (!string.IsNullOrEmpty(dsc.NumeroSerie))
                                    {
                                        AddToList(dsc.NumeroSerie);
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion
                #region INE
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.INEConstruccion != null)
                    {
                        // Each INEConstruccion entry writes its non-empty header values and a
                        // nonzero IdContabilidad, then, for every Entidad, its ClaveEntidad,
                        // Ambito and the nonzero IdContabilidad of each Contabilidad.
                        foreach (var ine in comprobante.Complemento.INEConstruccion)
                        {
                            if (!String.IsNullOrEmpty(ine.Version))
                            {
                                AddToList(ine.Version);
                            }
                            if (!String.IsNullOrEmpty(ine.TipoProceso))
                            {
                                AddToList(ine.TipoProceso);
                            }
                            if (!string.IsNullOrEmpty(ine.TipoComite))
                            {
                                AddToList(ine.TipoComite);
                            }
                            if (ine.IdContabilidad != 0)
                            {
                                AddToList(ine.IdContabilidad.ToString());
                            }
                            // The Entidad and Contabilidad lists are iterated without null checks
                            // and must be set.
                            foreach (var ent in ine.Entidad)
                            {
                                if (!string.IsNullOrEmpty(ent.ClaveEntidad))
                                {
                                    AddToList(ent.ClaveEntidad);
                                }
                                if (!string.IsNullOrEmpty(ent.Ambito))
                                {
                                    AddToList(ent.Ambito);
                                }
                                foreach (var cont in ent.Contabilidad)
                                {
                                    if (cont.IdContabilidad != 0)
                                    {
                                        AddToList(cont.IdContabilidad.ToString());
                                    }
                                }
                            }
                        }
                    }
                }
                #endregion
                #region carta porte
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.CartaPorte30 != null)
                    {
                        // Carta porte fields come from GeneraCadena_CartaPorte30 at this point,
                        // after INE and before payroll, with the same comprobante, decimal count
                        // and configuration; this is the only place the configuration argument is
                        // used.
                        GeneraCadena_CartaPorte30(comprobante, CantidadDecimales, configuracion);                       
                    }
                }
                #endregion
                #region NOMINA                
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.NominaEntity12 != null)
                    {                        
                        // Each payroll entry writes Version, TipoNomina, the three dates as
                        // yyyy-MM-dd and NumDiasPagados with three decimals (15 prints "15.000"),
                        // then totals, issuer, receiver, perceptions, deductions, other payments
                        // and disabilities, in that order.
                        foreach ( Entities.Complementos.Nomina12.NominaEntity nom in comprobante.Complemento.NominaEntity12)
                        {
                            
                            AddToList(nom.Version);
                            AddToList(nom.TipoNomina);
                            AddToList(nom.FechaPago.ToString("yyyy-MM-dd"));
                            AddToList(nom.FechaInicialPago.ToString("yyyy-MM-dd"));
                            AddToList(nom.FechaFinalPago.ToString("yyyy-MM-dd"));
                            AddToList(nom.NumDiasPagados.ToString("N3").Replace(",", ""));
                            // TotalPercepciones and TotalDeducciones appear only when nonzero.
                            if (nom.TotalPercepciones != 0)
                            {
                                AddToList(nom.TotalPercepciones.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                            }
                            if (nom.TotalDeducciones != 0)
                            {
                                AddToList(nom.TotalDeducciones.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                            }
                            // TotalOtrosPagos is written when nonzero, and also as zero when the
                            // only other payment has TipoOtroPago "002"; with two other payments
                            // totalling zero it is left out.
                            if (nom.OtrosPagos != null && nom.OtrosPagos.Count > 0)
                            {
                                if (nom.TotalOtrosPagos != 0)
                                {
                                    AddToList(nom.TotalOtrosPagos.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                                else if(nom.OtrosPagos.Count==1 && nom.OtrosPagos[0].TipoOtroPago == "002" && nom.TotalOtrosPagos == 0)
                                {
                                    AddToList(nom.TotalOtrosPagos.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                            }
                            // nom.Emisor is dereferenced without a check; Curp, RegistroPatronal
                            // and RfcPatronOrigen are each optional.
                            if (!String.IsNullOrEmpty(nom.Emisor.Curp))
                            {
                                AddToList(nom.Emisor.Curp);
                            }
                            
                            if (!String.IsNullOrEmpty(nom.Emisor.RegistroPatronal))
                            {
                                AddToList(nom.Emisor.RegistroPatronal);
                            }
                            
                            if (!String.IsNullOrEmpty(nom.Emisor.RfcPatronOrigen))
                            {
                                AddToList(nom.Emisor.RfcPatronOrigen);
                            }                            
                            
                            // MontoRecursoPropio is always written once EntidadSNCF exists, even
                            // when OrigenRecurso is empty.
                            if (nom.Emisor.EntidadSNCF != null) {
                                
                                if (!String.IsNullOrEmpty(nom.Emisor.EntidadSNCF.OrigenRecurso))
                                {
                                    AddToList(nom.Emisor.EntidadSNCF.OrigenRecurso);
                                }
                                AddToList(nom.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(cantidadDecimalesConstruida).Replace(",",""));
                            }
                            if(nom.Receptor != null) {
                                if (!String.IsNullOrEmpty(nom.Receptor.Curp))
                                {
                                    AddToList(nom.Receptor.Curp);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.NumSeguridadSocial))
                                {
                                    AddToList(nom.Receptor.NumSeguridadSocial);
                                }
                                // A default FechaInicioRelLaboral counts as unset and is skipped.
                                if (nom.Receptor.FechaInicioRelLaboral != new DateTime())
                                {
                                    AddToList(nom.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.Antigüedad))
                                {
                                    AddToList(nom.Receptor.Antigüedad.ToString());
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.TipoContrato))
                                {
                                    AddToList(nom.Receptor.TipoContrato);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.Sindicalizado))
                                {
                                    AddToList(nom.Receptor.Sindicalizado.ToString());
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.TipoJornada))
                                {
                                    AddToList(nom.Receptor.TipoJornada);
                                }
                                // TipoRegimen, like ClaveEntFed below, is always written through
                                // ToString, so it occupies a field regardless of value.
                                AddToList(nom.Receptor.TipoRegimen.ToString());
                                if (!String.IsNullOrEmpty(nom.Receptor.NumEmpleado))
                                {
                                    AddToList(nom.Receptor.NumEmpleado);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.Departamento))
                                {
                                    AddToList(nom.Receptor.Departamento);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.Puesto))
                                {
                                    AddToList(nom.Receptor.Puesto);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.RiesgoPuesto))
                                {
                                    AddToList(nom.Receptor.RiesgoPuesto.ToString());
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.PeriodicidadPago))
                                {
                                    AddToList(nom.Receptor.PeriodicidadPago);
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.Banco))
                                {
                                    AddToList(nom.Receptor.Banco.ToString());
                                }
                                if (!String.IsNullOrEmpty(nom.Receptor.CuentaBancaria))
                                {
                                    AddToList(nom.Receptor.CuentaBancaria.ToString());
                                }
                                // Salary amounts appear only when nonzero and use
                                // CantidadDecimales.
                                if (nom.Receptor.SalarioBaseCotApor != 0)
                                {
                                    AddToList(nom.Receptor.SalarioBaseCotApor.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                if (nom.Receptor.SalarioDiarioIntegrado != 0)
                                {
                                    AddToList(nom.Receptor.SalarioDiarioIntegrado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                AddToList(nom.Receptor.ClaveEntFed.ToString());
                                // Each subcontracting entry writes RfcLabora and PorcentajeTiempo,
                                // the latter with CantidadDecimales, so 50 prints "50.00" under
                                // N2.
                                if (nom.Receptor.SubContrataciones != null && nom.Receptor.SubContrataciones.Count>0)
                                {
                                    foreach (var sub in nom.Receptor.SubContrataciones)
                                    {
                                        AddToList(sub.RfcLabora.ToString());
                                        AddToList(sub.PorcentajeTiempo.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                }
                            }
                            // The three category totals appear only when nonzero, while
                            // TotalGravado and TotalExento are always written, even at zero.
                            if(nom.Percepciones != null) { 
                                if (nom.Percepciones.TotalSueldos != 0)
                                {
                                    AddToList(nom.Percepciones.TotalSueldos.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                if (nom.Percepciones.TotalSeparacionIndemnizacion != 0)
                                {
                                    AddToList(nom.Percepciones.TotalSeparacionIndemnizacion.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                if (nom.Percepciones.TotalJubilacionPensionRetiro != 0)
                                {
                                    AddToList(nom.Percepciones.TotalJubilacionPensionRetiro.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                AddToList(nom.Percepciones.TotalGravado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                AddToList(nom.Percepciones.TotalExento.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                if (nom.Percepciones.Percepciones != null && nom.Percepciones.Percepciones.Count > 0)
                                {
                                    // Each perception writes its text fields when non-empty, both
                                    // amounts always, the two share values when AccionesOTitulos
                                    // exists, and four values per overtime entry.
                                    foreach (var pec in nom.Percepciones.Percepciones)
                                    {
                                        if (!String.IsNullOrEmpty(pec.TipoPercepcion))
                                        {
                                            AddToList(pec.TipoPercepcion);
                                        }
                                        if (!String.IsNullOrEmpty(pec.Clave))
                                        {
                                            AddToList(pec.Clave);
                                        }
                                        if (!String.IsNullOrEmpty(pec.Concepto))
                                        {
                                            AddToList(pec.Concepto);
                                        }
                                        AddToList(pec.ImporteGravado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                        AddToList(pec.ImporteExento.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                        if (pec.AccionesOTitulos != null)
                                        {
                                            AddToList(pec.AccionesOTitulos.ValorMercado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                            AddToList(pec.AccionesOTitulos.PrecioAlOtorgarse.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                        }
                                        if (pec.HorasExtra != null && pec.HorasExtra.Count > 0)
                                        {
                                            foreach (var hrs in pec.HorasExtra)
                                            {
                                                // Overtime Dias and HorasExtra use default ToString,
                                                // not a decimal pattern; ImportePagado uses
                                                // CantidadDecimales.
                                                AddToList(hrs.Dias.ToString().Replace(",", ""));
                                                AddToList(hrs.TipoHoras.ToString());
                                                AddToList(hrs.HorasExtra.ToString().Replace(",", ""));                                                
                                                AddToList(hrs.ImportePagado.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                            }
                                        }
                                    }
                                }
                                // Retirement data: the three payment amounts only when nonzero,
                                // IngresoAcumulable and IngresoNoAcumulable always.
                                if (nom.Percepciones.JubilacionPensionRetiro != null)
                                {
                                    if (nom.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                    {
                                        AddToList(nom.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                    if (nom.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                    {
                                        AddToList(nom.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                    if (nom.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                    {
                                        AddToList(nom.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                    AddToList(nom.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    AddToList(nom.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                // Severance data always writes all five values; NumAñosServicio
                                // uses default ToString.
                                if (nom.Percepciones.SeparacionIndemnizacion != null)
                                {
                                    AddToList(nom.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    AddToList(nom.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",",""));
                                    AddToList(nom.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    AddToList(nom.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    AddToList(nom.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                            }
                            // Deduction totals appear only when nonzero; each deduction always
                            // writes TipoDeduccion and Importe, with Clave and Concepto when
                            // non-empty.
                            if(nom.Deducciones != null) {
                                if (nom.Deducciones.TotalOtrasDeducciones != 0)
                                {
                                    AddToList(nom.Deducciones.TotalOtrasDeducciones.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                if (nom.Deducciones.TotalImpuestosRetenidos != 0)
                                {
                                    AddToList(nom.Deducciones.TotalImpuestosRetenidos.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                                if (nom.Deducciones.Deducciones != null)
                                {
                                    foreach (var ded in nom.Deducciones.Deducciones)
                                    {
                                        AddToList(ded.TipoDeduccion.ToString());
                                        if (!String.IsNullOrEmpty(ded.Clave))
                                        {
                                            AddToList(ded.Clave);
                                        }
                                        if (!String.IsNullOrEmpty(ded.Concepto))
                                        {
                                            AddToList(ded.Concepto);
                                        }
                                        AddToList(ded.Importe.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                }
                            }
                            if (nom.OtrosPagos!=null && nom.OtrosPagos.Count>0) {
                                // Each other payment always writes TipoOtroPago, Clave, Concepto
                                // and Importe, then SubsidioCausado or the three
                                // balance-compensation values when those objects exist.
                                foreach (var otro in nom.OtrosPagos)
                                {
                                    AddToList(otro.TipoOtroPago);
                                    AddToList(otro.Clave);
                                    AddToList(otro.Concepto);
                                    AddToList(otro.Importe.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    if (otro.SubsidioAlEmpleo != null)
                                    {
                                        AddToList(otro.SubsidioAlEmpleo.SubsidioCausado.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                    if (otro.CompensacionSaldosAFavor != null)
                                    {
                                        AddToList(otro.CompensacionSaldosAFavor.SaldoAFavor.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                        AddToList(otro.CompensacionSaldosAFavor.Año.ToString().Replace(",",""));
                                        AddToList(otro.CompensacionSaldosAFavor.RemanenteSalFav.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                    }
                                }
                            }
                            if (nom.Incapacidades != null && nom.Incapacidades.Count>0) {
                                // Each disability writes days and type in default form and
                                // ImporteMonetario with CantidadDecimales.
                                foreach (var inc in nom.Incapacidades)
                                {
                                    AddToList(inc.DiasIncapacidad.ToString().Replace(",",""));
                                    AddToList(inc.TipoIncapacidad.ToString());
                                    AddToList(inc.ImporteMonetario.ToString(cantidadDecimalesConstruida).Replace(",",""));
                                }
                            }
                        }
                    }
                }
                #endregion
                #region Notarios Publicos
                if (comprobante.Complemento != null) {
                    if (comprobante.Complemento.NotariosPublicos != null) {
                        // Apart from Version, notary fields are passed without emptiness checks,
                        // so each existing block contributes a fixed number of slots.
                        var nota = comprobante.Complemento.NotariosPublicos;
                        if (!string.IsNullOrEmpty(nota.Version))
                        {
                            AddToList(nota.Version);
                        }
                        //Descripcion de inmuebles
                        if (nota.DescInmuebles != null)
                        {
                            // Each property writes eleven values, from TipoInmueble to
                            // CodigoPostal.
                            foreach (var inm in nota.DescInmuebles)
                            {
                                AddToList(inm.TipoInmueble);
                                AddToList(inm.Calle);
                                AddToList(inm.NoExterior);
                                AddToList(inm.NoInterior);
                                AddToList(inm.Colonia);
                                AddToList(inm.Localidad);
                                AddToList(inm.Referencia);
                                AddToList(inm.Municipio);
                                AddToList(inm.Estado);
                                AddToList(inm.Pais);
                                AddToList(inm.CodigoPostal);
                            }
                        }
                        //Datos Operacion
                        if (nota.DatosOeracion != null)
                        {
                            // Operation data: the instrument number through Convert.ToString, the
                            // date as yyyy-MM-dd and MontoOperacion, Subtotal and IVA with
                            // CantidadDecimales.
                            AddToList(Convert.ToString(nota.DatosOeracion.NumInstrumentoNotarial));
                            AddToList(nota.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                            AddToList(nota.DatosOeracion.MontoOperacion.ToString(cantidadDecimalesConstruida).Replace(",",""));
                            AddToList(nota.DatosOeracion.Subtotal.ToString(cantidadDecimalesConstruida).Replace(",",""));
                            AddToList(nota.DatosOeracion.IVA.ToString(cantidadDecimalesConstruida).Replace(",",""));
                        }
                        //Datos Notario
                        if (nota.DatosNotario != null)
                        {
                            // Notary data writes four values, with NumNotaria converted to text.
                            AddToList(nota.DatosNotario.CURP);
                            AddToList(Convert.ToString(nota.DatosNotario.NumNotaria));
                            AddToList(nota.DatosNotario.EntidadFederativa);
                            AddToList(nota.DatosNotario.Adscripcion);
                        }
                        //Enajenante
                        if (nota.DatosEnajenante != null)
                        {
                            // Seller data: CoproSocConyugalE first, then one person's five
                            // identifiers when DatosUnEnajenante exists, then six values per
                            // co-owner ending in Porcentaje with CantidadDecimales.
                            AddToList(nota.DatosEnajenante.CoproSocConyugalE);
                            if (nota.DatosEnajenante.DatosUnEnajenante != null)
                            {
                                AddToList(nota.DatosEnajenante.DatosUnEnajenante.Nombre);
                                AddToList(nota.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                AddToList(nota.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                AddToList(nota.DatosEnajenante.DatosUnEnajenante.RFC);
                                AddToList(nota.DatosEnajenante.DatosUnEnajenante.CURP);
                            }
                            if (nota.DatosEnajenante.DatosEnajenanteCopSC != null)
                            {
                                foreach (var ena in nota.DatosEnajenante.DatosEnajenanteCopSC)
                                {
                                    AddToList(ena.Nombre);
                                    AddToList(ena.ApellidoPaterno);
                                    AddToList(ena.ApellidoMaterno);
                                    AddToList(ena.RFC);
                                    AddToList(ena.CURP);
                                    AddToList(ena.Porcentaje.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                            }
                        }
                        //Datos Adquiriente
                        if (nota.DatosAdquiriente!= null)
                        {
                            // Buyer data repeats the seller layout using the DatosAdquiriente
                            // objects.
                            AddToList(nota.DatosAdquiriente.CoproSocConyugalE);
                            if (nota.DatosAdquiriente.DatosUnAdquiriente != null)
                            {
                                AddToList(nota.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                AddToList(nota.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                AddToList(nota.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                AddToList(nota.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                AddToList(nota.DatosAdquiriente.DatosUnAdquiriente.CURP);
                            }
                            if (nota.DatosAdquiriente.DatosAdquirientesCopSC != null)
                            {
                                foreach (var ena in nota.DatosAdquiriente.DatosAdquirientesCopSC)
                                {
                                    AddToList(ena.Nombre);
                                    AddToList(ena.ApellidoPaterno);
                                    AddToList(ena.ApellidoMaterno);
                                    AddToList(ena.RFC);
                                    AddToList(ena.CURP);
                                    AddToList(ena.Porcentaje.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                                }
                            }
                        }
                    }
                }
                #endregion
                #region Servicios Parciales de construccion
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ServiciosParciales != null)
                    {
                        // Each partial-construction entry writes Version, NumPerLicoAut and the
                        // property address parts when non-empty; Inmueble is dereferenced without
                        // a check.
                        foreach (var sep in comprobante.Complemento.ServiciosParciales)
                        {
                            if (!string.IsNullOrEmpty(sep.Version))
                            {
                                AddToList(sep.Version);
                            }
                            if (!string.IsNullOrEmpty(sep.NumPerLicoAut))
                            {
                                AddToList(sep.NumPerLicoAut);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Calle))
                            {
                                AddToList(sep.Inmueble.Calle);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.NoExterior))
                            {
                                AddToList(sep.Inmueble.NoExterior);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.NoInterior))
                            {
                                AddToList(sep.Inmueble.NoInterior);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Colonia))
                            {
                                AddToList(sep.Inmueble.Colonia);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Localidad))
                            {
                                AddToList(sep.Inmueble.Localidad);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Referencia))
                            {
                                AddToList(sep.Inmueble.Referencia);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Municipio))
                            {
                                AddToList(sep.Inmueble.Municipio);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.Estado))
                            {
                                AddToList(sep.Inmueble.Estado);
                            }
                            if (!string.IsNullOrEmpty(sep.Inmueble.CodigoPostal))
                            {
                                AddToList(sep.Inmueble.CodigoPostal);
                            }
                        }
                    }
                }
                #endregion
                #region Vehiculo usado
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.VehiculoUsado != null)
                    {
                        // Used vehicle: MontoAdquisicion, MontoEnajenacion and Valor are always
                        // written with CantidadDecimales; the identifying text fields appear only
                        // when non-empty.
                        var usados = comprobante.Complemento.VehiculoUsado;
                        if (!string.IsNullOrEmpty(usados.Version))
                        {
                            AddToList(usados.Version);
                        }
                        AddToList(usados.MontoAdquisicion.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                        AddToList(usados.MontoEnajenacion.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                        if (!string.IsNullOrEmpty(usados.ClaveVehicular))
                        {
                            AddToList(usados.ClaveVehicular);
                        }
                        if (!string.IsNullOrEmpty(usados.Marca))
                        {
                            AddToList(usados.Marca);
                        }
                        if (!string.IsNullOrEmpty(usados.Tipo))
                        {
                            AddToList(usados.Tipo);
                        }
                        if (!string.IsNullOrEmpty(usados.Modelo))
                        {
                            AddToList(usados.Modelo);
                        }
                        if (!string.IsNullOrEmpty(usados.NumeroMotor))
                        {
                            AddToList(usados.NumeroMotor);
                        }
                        if (!string.IsNullOrEmpty(usados.NumeroSerie))
                        {
                            AddToList(usados.NumeroSerie);
                        }
                        if (!string.IsNullOrEmpty(usados.NIV))
                        {
                            AddToList(usados.NIV);
                        }
                        AddToList(usados.Valor.ToString(cantidadDecimalesConstruida).Replace(",", ""));
                        // Customs data depends on AduanaNumero: without it neither AduanaFecha nor
                        // Aduana is written; with it AduanaFecha is always written as yyyy-MM-dd.
                        if (!string.IsNullOrEmpty(usados.AduanaNumero))
                        {
                            if (!string.IsNullOrEmpty(usados.AduanaNumero))
                            {
                                AddToList(usados.AduanaNumero);
                            }
                            AddToList(usados.AduanaFecha.ToString("yyyy-MM-dd"));
                            if (!string.IsNullOrEmpty(usados.Aduana))
                            {
                                AddToList(usados.Aduana);
                            }
                        }
                    }
                }
                #endregion
                #region Leyendas Fiscales
                if (comprobante.Complemento != null)
                {
                    // Legends are written only when the list has at least one entry; Version is
                    // trimmed before the emptiness test, so it must not be null.
                    if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                    {
                        if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        {
                            AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                        }
                        // Each legend writes disposicionFiscal, norma and textoLeyenda trimmed,
                        // skipping any that is null or only whitespace.
                        foreach (var leg in comprobante.Complemento.LeyendasFiscales.Leyendas)
                        {
                            if (leg.disposicionFiscal != null && !string.IsNullOrEmpty(leg.disposicionFiscal.Trim()))
                            {
                                AddToList(leg.disposicionFiscal.Trim());
                            }
                            if (leg.norma != null && !string.IsNullOrEmpty(leg.norma.Trim()))
                            {
                                AddToList(leg.norma.Trim());
                            }
                            if (leg.textoLeyenda != null && !string.IsNullOrEmpty(leg.textoLeyenda.Trim()))
                            {
                                AddToList(leg.textoLeyenda.Trim());
                            }
                        }
                    }
                }
                #endregion
                // Fields are joined with single pipes and wrapped in double pipes, so fields
                // "4.0", "A" and "100" give "||4.0|A|100||"; with no fields the result is "||||".
                regresa = "||" + string.Join("|", _fields.ToArray()) + "||";
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return regresa;
        }
    }
}
