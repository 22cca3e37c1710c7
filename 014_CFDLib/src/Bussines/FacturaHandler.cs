/*
 * Turns an invoice entity tree into a pipe-delimited original string and a version 2 XML document.
 * It also checks required fields, cleans text, reads stamp and payment attributes back out of XML,
 * verifies an RSA seal against a certificate file, and wraps several remote cancellation and
 * status services. GeneraCadena writes the retained, transferred and local tax totals onto the
 * entity, and GeneraArchivoXml writes those totals only when they hold values. Running
 * VerificaCaracteresEspeciales, then GeneraCadena, then GeneraArchivoXml (once Sello is set) keeps
 * the string and the XML consistent. The only instance state is the field list that GeneraCadena
 * rebuilds, so one instance should not run two GeneraCadena calls at once.
 */
using CFDLib.Entities;
using CFDLib.Entities.Complementos.PagoTerceros;
using CFDLib.Entities.Complementos.RecepcionPagos;
using CFDLib.Enumerations;
using Cryptography.Components;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Encodings;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.OpenSsl;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.X509;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace CFDLib.Bussines
{
    /// <summary>
    /// The only instance state is the field list that GeneraCadena fills through AddToList. The
    /// XML, validation, parsing and cancellation methods work only on their arguments and on the
    /// service objects they create.
    /// </summary>
    public class FacturaHandler
    {
        /// <summary>
        /// Ordered values of the original string being built. GeneraCadena replaces it with a fresh
        /// list at the start of each call, and AddToList appends to it. The sequence of AddToList
        /// calls therefore defines the field order of the output, so moving a call moves the field.
        /// </summary>
        private List<string> _fields;

        public FacturaHandler()
        {
            // Set here so the field holds a list from construction on, although GeneraCadena
            // replaces it before each use.
            this._fields = new List<string>();
        }

        /// <summary>
        /// Produces the original string: every non-empty value is trimmed, kept in a fixed order,
        /// joined with single pipes and wrapped in double pipes. An absent optional value leaves no
        /// empty slot, because AddToList drops it, so a value's position depends on which earlier
        /// values were present. As a side effect, the method writes TotalImpuestosRetenidos,
        /// TotalImpuestosTrasladados and the local tax totals onto the entity, and GeneraArchivoXml
        /// reads those totals later. Comprobante, Emisor, Receptor and Conceptos are dereferenced
        /// without checks and must be non-null.
        /// </summary>
        public string GeneraCadena(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string cadena;
            try
            {
                // Numeric format shared by most amounts. With CantidadDecimales 2 it is "N2", so
                // 1234.5 formats as "1,234.50" and becomes "1234.50" once the comma is removed.
                // The Replace strips only group separators when the current culture groups with
                // commas and uses a point for decimals. Some fields below ignore this format and
                // use a fixed N2, N3 or N6 instead.
                string format = string.Format("N{0}", CantidadDecimales);
                // Starts a fresh list so values left from an earlier call on the same instance are
                // not carried into this string.
                this._fields = new List<string>();
                // Splits the header into two layouts. Versions "2.0" and "3.0" take this branch.
                // "2.2", "3.2" and any other version string take the else branch, which adds the
                // payment method, place of issue, account number and original-folio values.
                if (((comprobante.Version == "2.0") || (comprobante.Version == "3.0")))
                {
                    // The version is the first field. If it is empty it is dropped, and the string
                    // would then start with the serie or the date.
                    this.AddToList(comprobante.Version);
                    // In this branch, serie, folio and the approval number and year belong only to
                    // "2.0". A "3.0" string goes straight from version to date.
                    if ((comprobante.Version == "2.0"))
                    {
                        this.AddToList(comprobante.Serie);
                    }
                    if ((comprobante.Version == "2.0"))
                    {
                        // Folio is numeric and its text is never empty, so it is emitted for "2.0"
                        // even when zero.
                        this.AddToList(comprobante.Folio.ToString());
                    }
                    this.AddToList(comprobante.FechaFormatted);
                    if ((comprobante.Version == "2.0"))
                    {
                        this.AddToList(comprobante.NoAprobacion.ToString());
                    }
                    if ((comprobante.Version == "2.0"))
                    {
                        this.AddToList(comprobante.AnoAprobacion.ToString());
                    }
                    this.AddToList(comprobante.TipoDeComprobante.ToString());
                    // FormaDePago and CondicionesDePago are passed straight through. AddToList
                    // drops empty values, so this gives the same output as the IsNullOrEmpty guard
                    // the other branch puts around CondicionesDePago.
                    this.AddToList(comprobante.FormaDePago);
                    this.AddToList(comprobante.CondicionesDePago);
                    // Subtotal and discount are always emitted. A number always formats to text,
                    // so a zero discount still appears, for example as "0.00".
                    this.AddToList(comprobante.SubTotal.ToString(format).Replace(",", ""));
                    this.AddToList(comprobante.Descuento.ToString(format).Replace(",", ""));
                    // The exchange rate sits between discount and currency only for "3.0", and the
                    // configuration flag can suppress it. "2.0" has no exchange rate or currency
                    // in this branch.
                    if (((!configuracion.HideExchangeRate && (comprobante.Version == "3.0"))))
                    {
                        this.AddToList(comprobante.TipoCambio.ToString(format).Replace(",", ""));
                    }
                    if ((comprobante.Version == "3.0"))
                    {
                        // Moneda is trimmed before AddToList sees it, so it must be non-null for
                        // "3.0" or Trim throws.
                        this.AddToList(comprobante.Moneda.Trim());
                    }
                    // Total closes the header of this layout. The issuer block that follows the
                    // branch is shared by both layouts.
                    this.AddToList(comprobante.Total.ToString(format).Replace(",", ""));
                }
                else
                {
                    // Layout for "2.2", "3.2" and any other version. The fields match the first
                    // layout up to the discount, then differ by version as the checks below show.
                    this.AddToList(comprobante.Version);
                    // Only "2.2" carries serie, folio and approval data here. "3.2" goes from
                    // version straight to date.
                    if ((comprobante.Version == "2.2"))
                    {
                        this.AddToList(comprobante.Serie);
                    }
                    if ((comprobante.Version == "2.2"))
                    {
                        this.AddToList(comprobante.Folio.ToString());
                    }
                    this.AddToList(comprobante.FechaFormatted);
                    if ((comprobante.Version == "2.2"))
                    {
                        this.AddToList(comprobante.NoAprobacion.ToString());
                    }
                    if ((comprobante.Version == "2.2"))
                    {
                        this.AddToList(comprobante.AnoAprobacion.ToString());
                    }
                    this.AddToList(comprobante.TipoDeComprobante.ToString());
                    this.AddToList(comprobante.FormaDePago);
                    // Payment conditions are optional in this layout and leave no slot when
                    // absent.
                    if (!string.IsNullOrEmpty(comprobante.CondicionesDePago))
                    {
                        this.AddToList(comprobante.CondicionesDePago);
                    }
                    this.AddToList(comprobante.SubTotal.ToString(format).Replace(",", ""));
                    this.AddToList(comprobante.Descuento.ToString(format).Replace(",", ""));
                    // For "3.2", exchange rate and currency follow the discount. With a payroll
                    // 1.2 complement the rate is written as "1" instead of TipoCambio. This agrees
                    // with the "1" quantities written for concepts below and with the TipoCambio
                    // attribute that GeneraArchivoXml writes in the same case.
                    if ((comprobante.Version == "3.2"))
                    {
                        if (!configuracion.HideExchangeRate)
                        {
                            if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                                this.AddToList("1");
                            else
                                this.AddToList(comprobante.TipoCambio.ToString(format).Replace(",", ""));
                        }
                        // Currency is required for "3.2": Trim on a null Moneda throws, and the
                        // exception leaves this method.
                        this.AddToList(comprobante.Moneda.Trim());
                    }
                    // Total is followed by payment method and place of issue for every version in
                    // this branch; either one is dropped when empty.
                    this.AddToList(comprobante.Total.ToString(format).Replace(",", ""));
                    this.AddToList(comprobante.MetodoDePago);
                    this.AddToList(comprobante.LugarExpedicion);
                    // The payment account number is optional and comes right after the place of
                    // issue.
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                    {
                        this.AddToList(comprobante.NumCtaPago);
                    }
                    // For "2.2" the exchange rate and currency come after the account number
                    // rather than after the discount. The rate is skipped when the configuration
                    // hides it or when it is zero or negative; with TipoCambio 0 only the currency
                    // is written. Moneda must be non-null here too.
                    if ((comprobante.Version == "2.2"))
                    {
                        if (!configuracion.HideExchangeRate && (comprobante.TipoCambio > 0.0))
                        {
                            this.AddToList(comprobante.TipoCambio.ToString(format).Replace(",", ""));
                        }
                        this.AddToList(comprobante.Moneda.Trim());
                    }
                    // The four original-folio values are independent. Any subset may appear,
                    // always in the order folio, serie, date, amount.
                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                    {
                        this.AddToList(comprobante.FolioFiscalOrig);
                    }
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                    {
                        this.AddToList(comprobante.SerieFolioFiscalOrig);
                    }
                    // Dates at or before the fixed cutoff count as not set, so a default DateTime
                    // leaves the field out. Later dates go through FormatDateISO8601 and come out
                    // as yyyy-MM-ddTHH:mm:ss.
                    if ((comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1)))
                    {
                        this.AddToList(this.FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                    }
                    // An original amount of zero or less is treated as absent and omitted.
                    if ((comprobante.MontoFolioFiscalOrig > 0.0))
                    {
                        this.AddToList(comprobante.MontoFolioFiscalOrig.ToString(format).Replace(",", ""));
                    }
                }
                // The issuer block starts here for both layouts. The RFC is read without a null
                // check on Emisor.
                this.AddToList(comprobante.Emisor.RFC);
                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    this.AddToList(comprobante.Emisor.Nombre);
                }
                // The fiscal address is emitted only when the object exists. Street, municipality,
                // state, country and postal code are passed unguarded, and the other parts are
                // guarded. Both forms behave the same, because AddToList drops empty values either
                // way.
                if (comprobante.Emisor.DomicilioFiscal != null)
                {
                    this.AddToList(comprobante.Emisor.DomicilioFiscal.Calle);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                    {
                        this.AddToList(comprobante.Emisor.DomicilioFiscal.NoExterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                    {
                        this.AddToList(comprobante.Emisor.DomicilioFiscal.NoInterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                    {
                        this.AddToList(comprobante.Emisor.DomicilioFiscal.Colonia);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                    {
                        this.AddToList(comprobante.Emisor.DomicilioFiscal.Localidad);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                    {
                        this.AddToList(comprobante.Emisor.DomicilioFiscal.Referencia);
                    }
                    this.AddToList(comprobante.Emisor.DomicilioFiscal.Municipio);
                    this.AddToList(comprobante.Emisor.DomicilioFiscal.Estado);
                    this.AddToList(comprobante.Emisor.DomicilioFiscal.Pais);
                    this.AddToList(comprobante.Emisor.DomicilioFiscal.CodigoPostal);
                }
                // The place-of-issue address is optional as a whole. Each part is added only when
                // it has text, in street-to-postal-code order, matching the fiscal address.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Calle);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.NoExterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.NoInterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Colonia);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Localidad);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Referencia);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Municipio);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.Estado);
                    }
                    this.AddToList(comprobante.Emisor.ExpedidoEn.Pais);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                    {
                        this.AddToList(comprobante.Emisor.ExpedidoEn.CodigoPostal);
                    }
                }
                // The tax regime is part of the string only for "2.2" and "3.2", placed after both
                // issuer addresses and before the receiver.
                if (((comprobante.Version == "2.2") || (comprobante.Version == "3.2")))
                {
                    this.AddToList(comprobante.Emisor.RegimenFiscal);
                }
                // Receiver block. Receptor must be non-null; its RFC and name are added directly
                // and drop out when empty.
                this.AddToList(comprobante.Receptor.RFC);
                this.AddToList(comprobante.Receptor.Nombre);
                // The receiver address is optional and follows the same part order as the issuer
                // addresses.
                if (comprobante.Receptor.Domicilio != null)
                {
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Calle);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.NoExterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.NoInterior);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Colonia);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Localidad);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Referencia);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Municipio);
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.Estado);
                    }
                    this.AddToList(comprobante.Receptor.Domicilio.Pais);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                    {
                        this.AddToList(comprobante.Receptor.Domicilio.CodigoPostal);
                    }
                }
                // One group per concept, in list order. Conceptos must be non-null because foreach
                // throws on a null list; an empty list simply adds no concept fields.
                foreach (ConceptoEntity c in comprobante.Conceptos)
                {
                    // With a payroll 1.2 complement, every concept's quantity is written as "1"
                    // whatever Cantidad holds. Otherwise Cantidad uses the shared decimal format.
                    if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                    {
                        this.AddToList("1");
                    }
                    else
                    {
                        this.AddToList(c.Cantidad.ToString(format).Replace(",", ""));
                    }
                    // Unit is passed without a check and drops out when empty. The identification
                    // number that follows is optional and sits between unit and description.
                    this.AddToList(c.Unidad);
                    if (!string.IsNullOrEmpty(c.NoIdentificacion))
                    {
                        this.AddToList(c.NoIdentificacion);
                    }
                    this.AddToList(c.Descripcion);
                    // The unit value always uses the caller's decimals, even when the line amount
                    // below switches to two decimals.
                    this.AddToList(c.ValorUnitario.ToString(format).Replace(",", ""));
                    // The line amount uses a fixed "N2" when a foreign-trade complement exists and
                    // the caller's decimals otherwise. With CantidadDecimales 4 and Importe 10.5
                    // it is "10.50" with the complement and "10.5000" without. GeneraArchivoXml
                    // always uses the caller's decimals for this attribute.
                    this.AddToList(c.Importe.ToString((comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null ? "N2" : format)).Replace(",", ""));
                    // Each customs entry adds number, date and office. The date is already text on
                    // the entity and is added without reformatting.
                    if (c.InformacionAduanera != null && c.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduaneraEntity ia in c.InformacionAduanera)
                        {
                            this.AddToList(ia.Numero);
                            this.AddToList(ia.Fecha);
                            this.AddToList(ia.Aduana);
                        }
                    }
                    // Each property-account entry adds one field; a null list adds nothing.
                    if (c.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity cp in c.CuentaPredial)
                        {
                            this.AddToList(cp.CuentaPredial);
                        }
                    }
                    #region Complemento de concepto venta vehiculos
                    // The vehicle-sale data comes from the document-level complement, not from the
                    // concept, but it sits inside the concept loop. Its values are therefore
                    // repeated once per concept: with three concepts the same vehicle values
                    // appear three times.
                    if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                    {
                        Entities.Complementos.VentaVehiculosEntity VendedorVehiculo = comprobante.Complemento.VentaVehiculos;
                        if (!string.IsNullOrEmpty(VendedorVehiculo.Version))
                            this.AddToList(VendedorVehiculo.Version);
                        if (!string.IsNullOrEmpty(VendedorVehiculo.ClaveVehicular))
                            this.AddToList(VendedorVehiculo.ClaveVehicular);
                        if (!string.IsNullOrEmpty(VendedorVehiculo.NIV))
                            this.AddToList(VendedorVehiculo.NIV);
                        // Customs number, date and office form a group. The date, formatted
                        // yyyy-MM-dd, is written only when a customs number exists.
                        if (!string.IsNullOrEmpty(VendedorVehiculo.AduanaNumero))
                        {
                            if (!string.IsNullOrEmpty(VendedorVehiculo.AduanaNumero))
                                this.AddToList(VendedorVehiculo.AduanaNumero);
                            this.AddToList(VendedorVehiculo.AduanaFecha.ToString("yyyy-MM-dd"));
                            if (!string.IsNullOrEmpty(VendedorVehiculo.Aduana))
                                this.AddToList(VendedorVehiculo.Aduana);
                        }
                    }
                    #endregion
                    #region Concepto Pago a cuenta de terceros
                    // Third-party block for this concept only, taken from the concept's own
                    // complement. Version, RFC and name come first, then address, customs data,
                    // parts, property account and taxes.
                    if (c.ComplementoConcepto != null && c.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        CLS_PorCuentadeTerceros PagoxTerceros = c.ComplementoConcepto.PorCuentadeTerceros;
                        if (!string.IsNullOrEmpty(PagoxTerceros.Version))
                            this.AddToList(PagoxTerceros.Version);
                        if (!string.IsNullOrEmpty(PagoxTerceros.RFC))
                            this.AddToList(PagoxTerceros.RFC);
                        if (!string.IsNullOrEmpty(PagoxTerceros.Nombre))
                            this.AddToList(PagoxTerceros.Nombre);
                        // Third-party fiscal address. Each part is added only when it has text,
                        // including country and postal code.
                        if (PagoxTerceros.InformacionFiscalTercero != null)
                        {
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Calle))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Calle);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.NoExterior))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.NoExterior);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.NoInterior))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.NoInterior);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Colonia))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Colonia);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Localidad))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Localidad);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Referencia))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Referencia);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Municipio))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Municipio);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Estado))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Estado);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.Pais))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.Pais);
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionFiscalTercero.CodigoPostal))
                                this.AddToList(PagoxTerceros.InformacionFiscalTercero.CodigoPostal);
                        }
                        // A single customs record of the third party. DateTime.MinValue marks an
                        // unset date and is skipped, so the number and office can appear without a
                        // date.
                        if (PagoxTerceros.InformacionAduanera != null)
                        {
                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionAduanera.Numero))
                                this.AddToList(PagoxTerceros.InformacionAduanera.Numero);

                            if (PagoxTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                this.AddToList(PagoxTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));

                            if (!string.IsNullOrEmpty(PagoxTerceros.InformacionAduanera.Aduana))
                                this.AddToList(PagoxTerceros.InformacionAduanera.Aduana);
                        }
                        // Only the customs entries of each part are emitted, in part order and
                        // then entry order. Other data on a part does not reach the string.
                        if (PagoxTerceros.Parte != null && PagoxTerceros.Parte.Count > 0)
                        {
                            foreach (Entities.Complementos.PagoTerceros.CLS_Parte itm in PagoxTerceros.Parte)
                            {
                                if (itm.InformacionAduanera != null && itm.InformacionAduanera.Count > 0)
                                {
                                    foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera obj in itm.InformacionAduanera)
                                    {
                                        if (!string.IsNullOrEmpty(obj.Numero))
                                            this.AddToList(obj.Numero);
                                        if (obj.Fecha != DateTime.MinValue)
                                            this.AddToList(obj.Fecha.ToString("yyyy-MM-dd"));
                                        if (!string.IsNullOrEmpty(obj.Aduana))
                                            this.AddToList(obj.Aduana);
                                    }
                                }
                            }
                        }
                        // The property account is added only when the object exists and its number
                        // has text.
                        if (PagoxTerceros.CuentaPredial != null && !string.IsNullOrEmpty(PagoxTerceros.CuentaPredial.Numero))
                            this.AddToList(PagoxTerceros.CuentaPredial.Numero);
                        if (PagoxTerceros.Impuestos != null)
                        {
                            //Retenciones
                            if (PagoxTerceros.Impuestos.Retenciones != null)
                            {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Retencion r in PagoxTerceros.Impuestos.Retenciones)
                                {
                                    // Retention tax names come from enumImpuestoRetencion via
                                    // Enum.GetName. A value that is not a defined member gives
                                    // null, which AddToList drops, leaving only the amount for
                                    // that retention.
                                    this.AddToList(Enum.GetName(typeof(enumImpuestoRetencion), r.Impuesto));
                                    this.AddToList(r.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                            //Traslados
                            if (PagoxTerceros.Impuestos.Traslados != null)
                            {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Traslado t in PagoxTerceros.Impuestos.Traslados)
                                {
                                    // Transfer entries skip rate and amount when they are zero or
                                    // negative, so a zero-rate transfer contributes only its tax
                                    // name.
                                    if(!string.IsNullOrEmpty(t.Impuesto))
                                    this.AddToList(t.Impuesto);
                                    if (t.Tasa > 0)
                                        this.AddToList(t.Tasa.ToString(format).Replace(",", ""));
                                    if (t.Importe > 0)
                                        this.AddToList(t.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                        }

                    }

                    #endregion
                }
               
                // Document-level retentions: each adds tax and amount, and the amounts are summed
                // as they go. Retenciones must be non-null whenever Impuestos is set, or foreach
                // throws.
                double totalImpuestosRetenidos = 0.0;
                if (comprobante.Impuestos != null)
                {                    
                    foreach (RetencionEntity r in comprobante.Impuestos.Retenciones)
                    {
                        this.AddToList(r.Impuesto.ToString());
                        this.AddToList(r.Importe.ToString(format).Replace(",", ""));
                        totalImpuestosRetenidos += r.Importe;
                    }
                    // Stores the sum on the entity; GeneraArchivoXml later writes this stored
                    // value as totalImpuestosRetenidos. Retentions of 10.00 and 5.33 store 15.33.
                    comprobante.Impuestos.TotalImpuestosRetenidos = new double?(totalImpuestosRetenidos);
                    // HasValue is always true right after the assignment above, so the total is
                    // emitted exactly when at least one retention exists. With no retentions the
                    // stored total is 0 but no field is added.
                    if (((comprobante.Impuestos.TotalImpuestosRetenidos.HasValue && (comprobante.Impuestos.Retenciones.Count > 0))))
                    {
                        this.AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(format).Replace(",", ""));
                    }
                }
                // Transfers follow the same pattern, adding tax, rate and amount for each entry.
                // Traslados must be non-null when Impuestos is set. Transfers of 16.00 and 8.50
                // store and emit a total of 24.50.
                double totalImpuestosTrasladados = 0.0;
                if ((comprobante.Impuestos != null))
                {
                    foreach (TrasladoEntity t in comprobante.Impuestos.Traslados)
                    {
                        this.AddToList(t.Impuesto.ToString());
                        this.AddToList(t.Tasa.ToString(format).Replace(",", ""));
                        this.AddToList(t.Importe.ToString(format).Replace(",", ""));
                        totalImpuestosTrasladados += t.Importe;
                    }
                    comprobante.Impuestos.TotalImpuestosTrasladados = new double?(totalImpuestosTrasladados);
                    if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue && (comprobante.Impuestos.Traslados.Count > 0))
                        this.AddToList(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(format).Replace(",", ""));
                }
                
                // Local taxes complement. Both totals are reset to 0 before summing, so values
                // from an earlier call are discarded, and each total holds a value after the
                // loops.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = new double?(0);
                    if ((comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0))
                    {
                        foreach (RetencionLocalEntity rl in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                        {
                            // An entry counts toward the total only when it has a name and a
                            // positive amount. The emit loop below uses the same filter, so the
                            // emitted total equals the sum of the emitted amounts.
                            if (!string.IsNullOrEmpty(rl.ImpLocRetenido) && rl.Importe > 0)
                            {
                                if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue)
                                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value + rl.Importe;
                                else
                                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = null;
                            }
                        }
                    }
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = new double?(0);
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                    {
                        foreach (TrasladoLocalEntity tl in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                        {
                            if (!string.IsNullOrEmpty(tl.ImpLocTrasladado) && tl.Importe > 0.0)
                            {
                                if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue)
                                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value + tl.Importe;
                                else
                                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = null;
                            }
                        }
                    }
                    // Both totals hold values at this point, so this block runs whenever the
                    // complement exists. A total of 0 is emitted as "0.00".
                    if ((comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue))
                    {
                        // Every local-tax value uses a fixed two decimals regardless of
                        // CantidadDecimales; a rate of 3 becomes "3.00". The version comes first
                        // and is dropped if empty.
                        this.AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue)
                        {
                            this.AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue)
                        {
                            this.AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));
                        }
                        // Entries follow both totals, retentions first and then transfers, each as
                        // name, rate, amount, and filtered as when summing.
                        if ((comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0))
                        {
                            foreach (RetencionLocalEntity rl2 in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                if (!string.IsNullOrEmpty(rl2.ImpLocRetenido) && rl2.Importe > 0.0)
                                {
                                    this.AddToList(rl2.ImpLocRetenido);
                                    this.AddToList(rl2.TasadeRetencion.ToString("N2").Replace(",", ""));
                                    this.AddToList(rl2.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                        if ((comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0))
                        {
                            foreach (TrasladoLocalEntity tl2 in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                if (!string.IsNullOrEmpty(tl2.ImpLocTrasladado) && tl2.Importe > 0.0)
                                {
                                    this.AddToList(tl2.ImpLocTrasladado);
                                    this.AddToList(tl2.TasadeTraslado.ToString("N2").Replace(",", ""));
                                    this.AddToList(tl2.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                    }
                }

                // The retail complement is emitted only when its total amount is non-zero; with a
                // zero total it contributes nothing at all.
                if (comprobante.ComplementoDetallista != null && comprobante.ComplementoDetallista.amountTotalAmount != 0.0 && comprobante.ComplementoDetallista.amountTotalAmount != 0.0)
                {
                    ComplementoDetallistaEntity detallista = comprobante.ComplementoDetallista;
                    if (!string.IsNullOrEmpty(detallista.documentStructureVersion))
                    {
                        this.AddToList(detallista.documentStructureVersion);
                    }
                    if (!string.IsNullOrEmpty(detallista.referenceIdentification))
                    {
                        this.AddToList(detallista.referenceIdentification);
                    }
                    // The reference date, formatted yyyy-MM-dd, and both amounts are written
                    // unconditionally once this block runs. The identifiers between them are
                    // optional.
                    this.AddToList(detallista.referenceDate.ToString("yyyy-MM-dd"));
                    if (!string.IsNullOrEmpty(detallista.glnBuyer))
                    {
                        this.AddToList(detallista.glnBuyer);
                    }
                    if (!string.IsNullOrEmpty(detallista.glnOfSeller))
                    {
                        this.AddToList(detallista.glnOfSeller);
                    }
                    if (!string.IsNullOrEmpty(detallista.alternatePartyIdentification))
                    {
                        this.AddToList(detallista.alternatePartyIdentification);
                    }
                    this.AddToList(detallista.amountTotalAmount.ToString(format).Replace(",", ""));
                    if (!string.IsNullOrEmpty(detallista.specialServicesTypeOfTotalAllowanceCharge))
                    {
                        this.AddToList(detallista.specialServicesTypeOfTotalAllowanceCharge);
                    }
                    this.AddToList(detallista.amountOfTotalAllowanceCharge.ToString(format).Replace(",", ""));
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
                {
                    // Older payroll complement. Header values come in a fixed order. The three
                    // payment dates are always present as yyyy-MM-dd, and days paid use the shared
                    // decimal format rather than the fixed three decimals of payroll 1.2.
                    NominaEntity nomina = comprobante.Complemento.NominaEntity;
                    if (!string.IsNullOrEmpty(nomina.Version))
                    {
                        this.AddToList(nomina.Version);
                    }
                    if (!string.IsNullOrEmpty(nomina.RegistroPatronal))
                    {
                        this.AddToList(nomina.RegistroPatronal);
                    }
                    if (!string.IsNullOrEmpty(nomina.NumEmpleado))
                    {
                        this.AddToList(nomina.NumEmpleado);
                    }
                    if (!string.IsNullOrEmpty(nomina.Curp))
                    {
                        this.AddToList(nomina.Curp);
                    }
                    this.AddToList(nomina.TipoRegimen.ToString());
                    if (!string.IsNullOrEmpty(nomina.NumSeguridadSocial))
                    {
                        this.AddToList(nomina.NumSeguridadSocial);
                    }
                    this.AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                    this.AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                    this.AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                    this.AddToList(nomina.NumDiasPagados.ToString(format).Replace(",", ""));
                    if (!string.IsNullOrEmpty(nomina.Departamento))
                    {
                        this.AddToList(nomina.Departamento);
                    }
                    if (!string.IsNullOrEmpty(nomina.Clabe))
                    {
                        this.AddToList(nomina.Clabe.ToString());
                    }
                    if (!string.IsNullOrEmpty(nomina.Banco))
                    {
                        this.AddToList(nomina.Banco.ToString());
                    }
                    // The employment start date is always written, followed by seniority through
                    // ToString.
                    this.AddToList(nomina.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                    this.AddToList(nomina.Antiguedad.ToString());
                    if (!string.IsNullOrEmpty(nomina.Puesto))
                    {
                        this.AddToList(nomina.Puesto);
                    }
                    if (!string.IsNullOrEmpty(nomina.TipoContrato))
                    {
                        this.AddToList(nomina.TipoContrato);
                    }
                    if (!string.IsNullOrEmpty(nomina.TipoJornada))
                    {
                        this.AddToList(nomina.TipoJornada);
                    }
                    if (!string.IsNullOrEmpty(nomina.PeriodicidadPago))
                    {
                        this.AddToList(nomina.PeriodicidadPago);
                    }
                    // Base salary and integrated daily salary are always emitted, even when zero,
                    // with the risk class between them when set.
                    this.AddToList(nomina.SalarioBaseCotApoor.ToString(format).Replace(",", ""));
                    if (!string.IsNullOrEmpty(nomina.RiesgoPuesto))
                    {
                        this.AddToList(nomina.RiesgoPuesto.ToString());
                    }
                    this.AddToList(nomina.SalarioDiarioIntegrado.ToString(format).Replace(",", ""));
                    // Perception totals and items appear only when there is at least one item.
                    // PersepcionEntity must be non-null when PercepcionesEntity is set. Each item
                    // adds type, key and concept, then the taxed and exempt amounts.
                    if (nomina.PercepcionesEntity != null && nomina.PercepcionesEntity.PersepcionEntity.Count > 0)
                    {
                        this.AddToList(nomina.PercepcionesEntity.TotalGravado.ToString(format).Replace(",", ""));
                        this.AddToList(nomina.PercepcionesEntity.TotalExento.ToString(format).Replace(",", ""));
                        foreach (PercepcionEntity p in nomina.PercepcionesEntity.PersepcionEntity)
                        {
                            if (!string.IsNullOrEmpty(p.TipoPercepcion))
                            {
                                this.AddToList(p.TipoPercepcion);
                            }
                            if (!string.IsNullOrEmpty(p.Clave))
                            {
                                this.AddToList(p.Clave);
                            }
                            if (!string.IsNullOrEmpty(p.Concepto))
                            {
                                this.AddToList(p.Concepto);
                            }
                            this.AddToList(p.ImporteGravado.ToString(format).Replace(",", ""));
                            this.AddToList(p.ImporteExento.ToString(format).Replace(",", ""));
                        }
                    }
                    // Deductions mirror the perceptions block. The type is added through ToString
                    // before key and concept, and DeduccionEntity must be non-null when
                    // DeduccionesEntity is set.
                    if (nomina.DeduccionesEntity != null && nomina.DeduccionesEntity.DeduccionEntity.Count > 0)
                    {
                        this.AddToList(nomina.DeduccionesEntity.TotalGravado.ToString(format).Replace(",", ""));
                        this.AddToList(nomina.DeduccionesEntity.TotalExento.ToString(format).Replace(",", ""));
                        foreach (DeduccionEntity d in nomina.DeduccionesEntity.DeduccionEntity)
                        {
                            this.AddToList(d.TipoDeduccion.ToString());
                            if (!string.IsNullOrEmpty(d.Clave))
                            {
                                this.AddToList(d.Clave);
                            }
                            if (!string.IsNullOrEmpty(d.Concepto))
                            {
                                this.AddToList(d.Concepto);
                            }
                            this.AddToList(d.ImporteGravado.ToString(format).Replace(",", ""));
                            this.AddToList(d.ImporteExento.ToString(format).Replace(",", ""));
                        }
                    }
                    // Incapacity entries add days, type and discount. Days use the shared decimal
                    // format here.
                    if (nomina.IncapacidadEntity != null && nomina.IncapacidadEntity.Count > 0)
                    {
                        foreach (IncapacidadEntity i in nomina.IncapacidadEntity)
                        {
                            this.AddToList(i.DiasIncapacidad.ToString(format).Replace(",", ""));
                            this.AddToList(i.TipoIncapacidad.ToString());
                            this.AddToList(i.Descuento.ToString(format).Replace(",", ""));
                        }
                    }
                    // Overtime entries add days, hour type, hours and amount paid; only the amount
                    // uses the decimal format.
                    if (nomina.HorasExtraEntity != null && nomina.HorasExtraEntity.Count > 0)
                    {
                        foreach (HoraExtraEntity h in nomina.HorasExtraEntity)
                        {
                            this.AddToList(h.Dias.ToString());
                            if (!string.IsNullOrEmpty(h.TipoHoras))
                            {
                                this.AddToList(h.TipoHoras);
                            }
                            this.AddToList(h.HorasExtra.ToString());
                            this.AddToList(h.ImportePagado.ToString(format).Replace(",", ""));
                        }
                    }
                }
                // Payroll 1.2 complement: one complete block per entry in the list, in list order,
                // each starting with its version and payroll type.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    foreach (Entities.Complementos.Nomina12.NominaEntity nomina in comprobante.Complemento.NominaEntity12)
                    {
                        this.AddToList(nomina.Version);
                        this.AddToList(nomina.TipoNomina);
                        this.AddToList(nomina.FechaPago.ToString("yyyy-MM-dd"));
                        this.AddToList(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                        this.AddToList(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                        // Days paid always use three decimals, independent of CantidadDecimales;
                        // 15 becomes "15.000".
                        this.AddToList(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));
                        // The three totals are left out when zero rather than written as "0.00".
                        if (nomina.TotalPercepciones != 0)
                            this.AddToList(nomina.TotalPercepciones.ToString(format).Replace(",", ""));
                        if (nomina.TotalDeducciones != 0)
                            this.AddToList(nomina.TotalDeducciones.ToString(format).Replace(",", ""));
                        if (nomina.TotalOtrosPagos != 0)
                            this.AddToList(nomina.TotalOtrosPagos.ToString(format).Replace(",", ""));

                        // The employer sub-object is dereferenced directly, so it must be non-null
                        // for every payroll entry.
                        if (!string.IsNullOrEmpty(nomina.Emisor.Curp))
                            this.AddToList(nomina.Emisor.Curp);
                        if (!string.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                            this.AddToList(nomina.Emisor.RegistroPatronal);
                        if (!string.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                            this.AddToList(nomina.Emisor.RfcPatronOrigen);
                        // Resource-origin data: the origin text is optional, while
                        // MontoRecursoPropio is always written once the sub-object exists.
                        if (nomina.Emisor.EntidadSNCF != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Emisor.EntidadSNCF.OrigenRecurso))
                                this.AddToList(nomina.Emisor.EntidadSNCF.OrigenRecurso);
                            this.AddToList(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(format).Replace(",", ""));
                        }
                        // Employee block, skipped entirely when Receptor is null. Most values are
                        // optional. The start date, Antigüedad, TipoRegimen and ClaveEntFed are
                        // always written.
                        if (nomina.Receptor != null)
                        {
                            if (!string.IsNullOrEmpty(nomina.Receptor.Curp))
                                this.AddToList(nomina.Receptor.Curp);
                            if (!string.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                                this.AddToList(nomina.Receptor.NumSeguridadSocial);
                            // Antigüedad and ClaveEntFed are strings that are cleaned as text
                            // elsewhere. They are called with ToString here, so a null value
                            // throws instead of being dropped.
                            this.AddToList(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                            this.AddToList(nomina.Receptor.Antigüedad.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoContrato))
                                this.AddToList(nomina.Receptor.TipoContrato);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                                this.AddToList(nomina.Receptor.Sindicalizado.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                                this.AddToList(nomina.Receptor.TipoJornada);
                            this.AddToList(nomina.Receptor.TipoRegimen.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.NumEmpleado))
                                this.AddToList(nomina.Receptor.NumEmpleado);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Departamento))
                                this.AddToList(nomina.Receptor.Departamento);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Puesto))
                                this.AddToList(nomina.Receptor.Puesto);
                            if (!string.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                                this.AddToList(nomina.Receptor.RiesgoPuesto.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.PeriodicidadPago))
                                this.AddToList(nomina.Receptor.PeriodicidadPago);
                            if (!string.IsNullOrEmpty(nomina.Receptor.Banco))
                                this.AddToList(nomina.Receptor.Banco.ToString());
                            if (!string.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                                this.AddToList(nomina.Receptor.CuentaBancaria.ToString());
                            // Salary base and integrated salary are left out when zero.
                            if (nomina.Receptor.SalarioBaseCotApor != 0)
                                this.AddToList(nomina.Receptor.SalarioBaseCotApor.ToString(format).Replace(",", ""));
                            if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                                this.AddToList(nomina.Receptor.SalarioDiarioIntegrado.ToString(format).Replace(",", ""));
                            this.AddToList(nomina.Receptor.ClaveEntFed.ToString());
                            // Each subcontracting entry adds the RFC worked for and the time
                            // percentage in the shared format.
                            if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0)
                            {
                                foreach (Entities.Complementos.Nomina12.SubContratacionEntity sc in nomina.Receptor.SubContrataciones)
                                {
                                    this.AddToList(sc.RfcLabora.ToString());
                                    this.AddToList(sc.PorcentajeTiempo.ToString(format).Replace(",", ""));
                                }
                            }
                        }
                        // Perceptions: the three category totals are omitted when zero, while
                        // TotalGravado and TotalExento are always written.
                        if (nomina.Percepciones != null)
                        {
                            if (nomina.Percepciones.TotalSueldos != 0)
                                this.AddToList(nomina.Percepciones.TotalSueldos.ToString(format).Replace(",", ""));
                            if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                                this.AddToList(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(format).Replace(",", ""));
                            if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                                this.AddToList(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(format).Replace(",", ""));
                            this.AddToList(nomina.Percepciones.TotalGravado.ToString(format).Replace(",", ""));
                            this.AddToList(nomina.Percepciones.TotalExento.ToString(format).Replace(",", ""));
                            if (nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                            {
                                // Each perception adds type, key, concept, taxed and exempt
                                // amounts, then its optional share-option values and its overtime
                                // entries nested right after it.
                                foreach (Entities.Complementos.Nomina12.PercepcionEntity p in nomina.Percepciones.Percepciones)
                                {
                                    if (!string.IsNullOrEmpty(p.TipoPercepcion))
                                        this.AddToList(p.TipoPercepcion);
                                    if (!string.IsNullOrEmpty(p.Clave))
                                        this.AddToList(p.Clave);
                                    if (!string.IsNullOrEmpty(p.Concepto))
                                        this.AddToList(p.Concepto);
                                    this.AddToList(p.ImporteGravado.ToString(format).Replace(",", ""));
                                    this.AddToList(p.ImporteExento.ToString(format).Replace(",", ""));
                                    if (p.AccionesOTitulos != null)
                                    {
                                        this.AddToList(p.AccionesOTitulos.ValorMercado.ToString(format).Replace(",", ""));
                                        this.AddToList(p.AccionesOTitulos.PrecioAlOtorgarse.ToString(format).Replace(",", ""));
                                    }
                                    if (p.HorasExtra != null && p.HorasExtra.Count > 0)
                                    {
                                        foreach (Entities.Complementos.Nomina12.HorasExtraEntity he in p.HorasExtra)
                                        {
                                            // Overtime days and hours use default ToString with
                                            // commas removed, not the decimal format. Only the
                                            // amount paid uses the shared format.
                                            this.AddToList(he.Dias.ToString().Replace(",", ""));
                                            this.AddToList(he.TipoHoras.ToString());
                                            this.AddToList(he.HorasExtra.ToString().Replace(",", ""));
                                            this.AddToList(he.ImportePagado.ToString(format).Replace(",", ""));
                                        }
                                    }
                                }
                            }
                            // Retirement block: all five amounts are written whenever the
                            // sub-object exists, zero values included.
                            if (nomina.Percepciones.JubilacionPensionRetiro != null)
                            {
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(format).Replace(",", ""));
                            }
                            // Severance block: total paid, years of service, last ordinary monthly
                            // salary, then accumulable and non-accumulable income.
                            if (nomina.Percepciones.SeparacionIndemnizacion != null)
                            {
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(format).Replace(",", ""));
                                this.AddToList(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(format).Replace(",", ""));
                            }
                        }
                        // Deductions: the two totals are omitted when zero. Each deduction adds
                        // type, optional key and concept, and amount.
                        if (nomina.Deducciones != null)
                        {
                            if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                                this.AddToList(nomina.Deducciones.TotalOtrasDeducciones.ToString(format).Replace(",", ""));
                            if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                                this.AddToList(nomina.Deducciones.TotalImpuestosRetenidos.ToString(format).Replace(",", ""));
                            if (nomina.Deducciones.Deducciones != null)
                            {
                                foreach (Entities.Complementos.Nomina12.DeduccionEntity d in nomina.Deducciones.Deducciones)
                                {
                                    this.AddToList(d.TipoDeduccion.ToString());
                                    if (!string.IsNullOrEmpty(d.Clave))
                                        this.AddToList(d.Clave);
                                    if (!string.IsNullOrEmpty(d.Concepto))
                                        this.AddToList(d.Concepto);
                                    this.AddToList(d.Importe.ToString(format).Replace(",", ""));
                                }
                            }
                        }
                        // Other payments add type, key, concept and amount, then the employment
                        // subsidy and the balance-compensation values when those sub-objects
                        // exist.
                        if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                        {
                            foreach (Entities.Complementos.Nomina12.OtroPagoEntity op in nomina.OtrosPagos)
                            {
                                this.AddToList(op.TipoOtroPago);
                                this.AddToList(op.Clave);
                                this.AddToList(op.Concepto);
                                this.AddToList(op.Importe.ToString(format).Replace(",", ""));
                                if (op.SubsidioAlEmpleo != null)
                                    this.AddToList(op.SubsidioAlEmpleo.SubsidioCausado.ToString(format).Replace(",", ""));
                                if (op.CompensacionSaldosAFavor != null)
                                {
                                    this.AddToList(op.CompensacionSaldosAFavor.SaldoAFavor.ToString(format).Replace(",", ""));
                                    this.AddToList(op.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                    this.AddToList(op.CompensacionSaldosAFavor.RemanenteSalFav.ToString(format).Replace(",", ""));
                                }
                            }
                        }
                        // Incapacities add days as default text with commas removed, the type, and
                        // the amount in the shared format.
                        if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                        {
                            foreach (Entities.Complementos.Nomina12.IncapacidadEntity i in nomina.Incapacidades)
                            {
                                this.AddToList(i.DiasIncapacidad.ToString().Replace(",", ""));
                                this.AddToList(i.TipoIncapacidad.ToString());
                                this.AddToList(i.ImporteMonetario.ToString(format).Replace(",", ""));
                            }
                        }
                    }
                }

                if (comprobante.Complemento!=null && comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    // Notary complement. Most address and person values are passed without checks,
                    // so empty ones drop out and the remaining values move up in the string.
                    Entities.NotariosPublicosEntity.NotariosPublicosEntity notarioPublico = comprobante.Complemento.NotariosPublicosEntity;
                    if(!string.IsNullOrEmpty(notarioPublico.Version))
                    {
                        this.AddToList(notarioPublico.Version);
                    }
                    if(notarioPublico.DescInmuebles != null)
                    {
                        // Each property adds type followed by the full address from street to
                        // postal code.
                        foreach (Entities.NotariosPublicosEntity.DescInmueble dI in notarioPublico.DescInmuebles)
                        {
                            this.AddToList(dI.TipoInmueble);
                            this.AddToList(dI.Calle);
                            this.AddToList(dI.NoExterior);
                            this.AddToList(dI.NoInterior);
                            this.AddToList(dI.Colonia);
                            this.AddToList(dI.Localidad);
                            this.AddToList(dI.Referencia);
                            this.AddToList(dI.Municipio);
                            this.AddToList(dI.Estado);
                            this.AddToList(dI.Pais);
                            this.AddToList(dI.CodigoPostal);
                        }
                    }
                    if(notarioPublico.DatosOeracion != null)
                    {
                        // The numeric instrument and notary numbers go through Convert.ToString.
                        // The date is written yyyy-MM-dd and the three amounts in the shared
                        // format.
                        this.AddToList(Convert.ToString(notarioPublico.DatosOeracion.NumInstrumentoNotarial));
                        this.AddToList(notarioPublico.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        this.AddToList(notarioPublico.DatosOeracion.MontoOperacion.ToString(format).Replace(",", ""));
                        this.AddToList(notarioPublico.DatosOeracion.Subtotal.ToString(format).Replace(",", ""));
                        this.AddToList(notarioPublico.DatosOeracion.IVA.ToString(format).Replace(",", ""));
                    }
                    if(notarioPublico.DatosNotario != null)
                    {
                        this.AddToList(notarioPublico.DatosNotario.CURP);
                        this.AddToList(Convert.ToString(notarioPublico.DatosNotario.NumNotaria));
                        this.AddToList(notarioPublico.DatosNotario.EntidadFederativa);
                        this.AddToList(notarioPublico.DatosNotario.Adscripcion);
                    }
                    // Seller data: the co-ownership flag, then the single seller if present, then
                    // each co-owner with name, surnames, RFC, CURP and percentage.
                    if(notarioPublico.DatosEnajenante != null)
                    {
                        this.AddToList(notarioPublico.DatosEnajenante.CoproSocConyugalE);
                        if(notarioPublico.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            this.AddToList(notarioPublico.DatosEnajenante.DatosUnEnajenante.Nombre);
                            this.AddToList(notarioPublico.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            this.AddToList(notarioPublico.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            this.AddToList(notarioPublico.DatosEnajenante.DatosUnEnajenante.RFC);
                            this.AddToList(notarioPublico.DatosEnajenante.DatosUnEnajenante.CURP);
                        }
                        if(notarioPublico.DatosEnajenante.DatosEnajenanteCopSC!=null)
                        {
                            foreach(Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notarioPublico.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                this.AddToList(datosEnajenanteCopSC.Nombre);
                                this.AddToList(datosEnajenanteCopSC.ApellidoPaterno);
                                this.AddToList(datosEnajenanteCopSC.ApellidoMaterno);
                                this.AddToList(datosEnajenanteCopSC.RFC);
                                this.AddToList(datosEnajenanteCopSC.CURP);
                                this.AddToList(datosEnajenanteCopSC.Porcentaje.ToString(format).Replace(",", ""));
                            }
                        }
                    }
                    // Buyer data follows the same layout as the seller data.
                    if(notarioPublico.DatosAdquiriente != null)
                    {
                        this.AddToList(notarioPublico.DatosAdquiriente.CoproSocConyugalE);
                        if(notarioPublico.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            this.AddToList(notarioPublico.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            this.AddToList(notarioPublico.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            this.AddToList(notarioPublico.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            this.AddToList(notarioPublico.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            this.AddToList(notarioPublico.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }
                        if(notarioPublico.DatosAdquiriente.DatosAdquirientesCopSC!=null)
                        {
                            foreach(Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in notarioPublico.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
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

                if(comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                {
                    // Partial construction services: one group per entry. Inmueble is dereferenced
                    // without a check and must be non-null; its country is not part of the string.
                    foreach(Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity servicioParcialConstruccion in comprobante.Complemento.ServiciosParcialesContruccion)
                    {
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Version))
                        {
                            this.AddToList(servicioParcialConstruccion.Version);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.NumPerLicoAut))
                        {
                            this.AddToList(servicioParcialConstruccion.NumPerLicoAut);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Calle))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Calle);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.NoExterior))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.NoExterior);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.NoInterior))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.NoInterior);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Colonia))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Colonia);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Localidad))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Localidad);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Referencia))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Referencia);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Municipio))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Municipio);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.Estado))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.Estado);
                        }
                        if(!string.IsNullOrEmpty(servicioParcialConstruccion.Inmueble.CodigoPostal))
                        {
                            this.AddToList(servicioParcialConstruccion.Inmueble.CodigoPostal);
                        }
                    }
                }

                if(comprobante.Complemento!=null && comprobante.Complemento.VehiculoUsado != null)
                {
                    // Used-vehicle complement: acquisition amount, sale amount and Valor are
                    // always written, and the descriptive values only when present.
                    Entities.Complementos.VehiculoUsadoEntity vehiculoUsado = comprobante.Complemento.VehiculoUsado;
                    if(!string.IsNullOrEmpty(vehiculoUsado.Version))
                    {
                        this.AddToList(vehiculoUsado.Version);
                    }
                    this.AddToList(vehiculoUsado.MontoAdquisicion.ToString(format).Replace(",", ""));
                    this.AddToList(vehiculoUsado.MontoEnajenacion.ToString(format).Replace(",", ""));
                    if (!string.IsNullOrEmpty(vehiculoUsado.ClaveVehicular))
                        this.AddToList(vehiculoUsado.ClaveVehicular);
                    if (!string.IsNullOrEmpty(vehiculoUsado.Marca))
                        this.AddToList(vehiculoUsado.Marca);
                    if (!string.IsNullOrEmpty(vehiculoUsado.Tipo))
                        this.AddToList(vehiculoUsado.Tipo);
                    if (!string.IsNullOrEmpty(vehiculoUsado.Modelo))
                        this.AddToList(vehiculoUsado.Modelo);
                    if (!string.IsNullOrEmpty(vehiculoUsado.NumeroMotor))
                        this.AddToList(vehiculoUsado.NumeroMotor);
                    if (!string.IsNullOrEmpty(vehiculoUsado.NumeroSerie))
                        this.AddToList(vehiculoUsado.NumeroSerie);
                    if (!string.IsNullOrEmpty(vehiculoUsado.NIV))
                        this.AddToList(vehiculoUsado.NIV);
                    this.AddToList(vehiculoUsado.Valor.ToString(format).Replace(",", ""));
                    // As in the vehicle-sale block, the customs date is written only when a
                    // customs number exists.
                    if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
                    {
                        if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
                            this.AddToList(vehiculoUsado.AduanaNumero);
                        this.AddToList(vehiculoUsado.AduanaFecha.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(vehiculoUsado.Aduana))
                            this.AddToList(vehiculoUsado.Aduana);
                    }
                }

                // Foreign-trade complement, one group per entry. Emisor, Receptor, Destinatario,
                // its Domicilio and Mercancias are dereferenced without checks and must be
                // non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                {
                    // Collapses runs of two or more spaces into one after trimming, so "ACME  SA
                    // DE CV" becomes "ACME SA DE CV". It is applied to the recipient name and
                    // address parts only; the postal code is added as given.
                    System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(@"[ ]{2,}", System.Text.RegularExpressions.RegexOptions.None);
                    foreach (Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity ce in comprobante.Complemento.ComercioExteriorConstruccion)
                    {
                        if (!string.IsNullOrEmpty(ce.Version))
                        {
                            this.AddToList(ce.Version);
                        }
                        if (!string.IsNullOrEmpty(ce.TipoOperacion))
                        {
                            this.AddToList(ce.TipoOperacion);
                        }
                        if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                        {
                            this.AddToList(ce.ClaveDePedimento);
                        }
                        // CertificadoOrigen and Subdivision are written with ToString whenever
                        // they are non-null, so a value of 0 still appears.
                        if (ce.CertificadoOrigen != null)
                        {
                            this.AddToList(ce.CertificadoOrigen.ToString());
                        }
                        if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                        {
                            this.AddToList(ce.NumCertificadoOrigen);
                        }
                        if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                        {
                            this.AddToList(ce.NumeroExportadorConfiable);
                        }
                        if (!string.IsNullOrEmpty(ce.Incoterm))
                        {
                            this.AddToList(ce.Incoterm);
                        }
                        if (ce.Subdivision != null)
                        {
                            this.AddToList(ce.Subdivision.ToString());
                        }
                        if (!string.IsNullOrEmpty(ce.Observaciones))
                        {
                            this.AddToList(ce.Observaciones);
                        }
                        // Values equal to their type's default (zero) are skipped. The exchange
                        // rate uses plain ToString, so its digits follow the stored value and the
                        // current culture. TotalUSD always uses two decimals.
                        if (ce.TipoCambioUSD != default)
                        {
                            this.AddToList(ce.TipoCambioUSD.ToString());
                        }
                        if (ce.TotalUSD != default)
                        {
                            this.AddToList(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());
                        }
                        if (!string.IsNullOrEmpty(ce.Emisor.Curp))
                        {
                            this.AddToList(ce.Emisor.Curp);
                        }
                        if (!string.IsNullOrEmpty(ce.Receptor.Curp))
                        {
                            this.AddToList(ce.Receptor.Curp);
                        }
                        if (!string.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                        {
                            this.AddToList(ce.Receptor.NumRegIdTrib);
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                        {
                            this.AddToList(ce.Destinatario.NumRegIdTrib);
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Rfc))
                        {
                            this.AddToList(ce.Destinatario.Rfc);
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Curp))
                        {
                            this.AddToList(ce.Destinatario.Curp);
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Nombre.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Calle))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Calle.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Colonia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Localidad.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Referencia.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Municipio.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Estado))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Estado.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Pais))
                        {
                            this.AddToList(regex.Replace(ce.Destinatario.Domicilio.Pais.Trim(), " "));
                        }
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.CodigoPostal))
                        {
                            this.AddToList(ce.Destinatario.Domicilio.CodigoPostal);
                        }

                        #region Mercancia
                        // Each good adds an optional id, tariff code, customs quantity, unit and
                        // unit value, then ValorDolares with two decimals, then its specific
                        // descriptions. ValorDolares is always written. DescripcionesEspecificas
                        // must be non-null for every good.
                        foreach (Entities.ComercioExteriorConstruccion.CLS_Mercancia cem in ce.Mercancias)
                        {
                            if (!string.IsNullOrEmpty(cem.NoIdentificacion))
                            {
                                this.AddToList(cem.NoIdentificacion);
                            }
                            if (!string.IsNullOrEmpty(cem.FraccionArancelaria))
                            {
                                this.AddToList(cem.FraccionArancelaria);
                            }
                            // Customs quantity and unit value are skipped when zero and otherwise
                            // use default ToString, not the shared format.
                            if (cem.CantidadAduana != default)
                            {
                                this.AddToList(cem.CantidadAduana.ToString().Replace(",", "").Trim());
                            }
                            if (!string.IsNullOrEmpty(cem.UnidadAduana))
                            {
                                this.AddToList(cem.UnidadAduana);
                            }
                            if (cem.ValorUnitarioAduana != default)
                            {
                                this.AddToList(cem.ValorUnitarioAduana.ToString());
                            }
                            this.AddToList(cem.ValorDolares.ToString("N2").Replace(",", "").Trim());

                            foreach (Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica ded in cem.DescripcionesEspecificas)
                            {
                                if (!string.IsNullOrEmpty(ded.Marca))
                                {
                                    this.AddToList(ded.Marca);
                                }
                                if (!string.IsNullOrEmpty(ded.Modelo))
                                {
                                    this.AddToList(ded.Modelo);
                                }
                                if (!string.IsNullOrEmpty(ded.SubModelo))
                                {
                                    this.AddToList(ded.SubModelo);
                                }
                                if (!string.IsNullOrEmpty(ded.NumeroSerie))
                                {
                                    this.AddToList(ded.NumeroSerie);
                                }
                            }
                        }
                        #endregion
                    }

                    
                }

                if(comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    // Electoral complement: header values, then each entity with its key and
                    // scope, then each of its accounting ids. A zero id counts as unset and is
                    // skipped. The Entidad and Contabilidad lists must be non-null.
                    foreach(Entities.INEConstruccion.CLS_INEEntity ineEntity in comprobante.Complemento.INEConstruccion)
                    {
                        if(!string.IsNullOrEmpty(ineEntity.Version))
                        {
                            this.AddToList(ineEntity.Version);
                        }
                        if(!string.IsNullOrEmpty(ineEntity.TipoProceso))
                        {
                            this.AddToList(ineEntity.TipoProceso);
                        }
                        if(!string.IsNullOrEmpty(ineEntity.TipoComite))
                        {
                            this.AddToList(ineEntity.TipoComite);
                        }
                        if (ineEntity.IdContabilidad != default)
                        {
                            this.AddToList(ineEntity.IdContabilidad.ToString());
                        }
                        #region Entidad INE Con truccion
                        foreach (Entities.INEConstruccion.CLS_Entidad ent in ineEntity.Entidad)
                        {
                            if (!string.IsNullOrEmpty(ent.ClaveEntidad))
                            {
                                this.AddToList(ent.ClaveEntidad);
                            }
                            if (!string.IsNullOrEmpty(ent.Ambito))
                            {
                                this.AddToList(ent.Ambito);
                            }
                            #region Contabilidad
                            foreach (Entities.INEConstruccion.CLS_Contabilidad con in ent.Contabilidad)
                            {
                                if (con.IdContabilidad != default)
                                {
                                    this.AddToList(con.IdContabilidad.ToString());
                                }
                            }
                            #endregion
                        }
                        #endregion
                    }
                }

                // The payments complement runs only when at least one payment exists. Payment
                // values are already strings on the entity and are added as they are apart from
                // trimming. Only the tax amounts and rates below are formatted here.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))                    
                        this.AddToList(comprobante.Complemento.RecepcionPagos.Version);                   

                    foreach (Entities.Complementos.RecepcionPagos.CLS_Pago p in comprobante.Complemento.RecepcionPagos.Pagos)
                    {
                        if (!string.IsNullOrEmpty(p.FechaPago))
                            this.AddToList(p.FechaPago);
                        if (!string.IsNullOrEmpty(p.FormaDePagoP))
                            this.AddToList(p.FormaDePagoP);
                        if (!string.IsNullOrEmpty(p.MonedaP))
                            this.AddToList(p.MonedaP);
                        if (!string.IsNullOrEmpty(p.TipoCambioP))
                            this.AddToList(p.TipoCambioP);
                        if (!string.IsNullOrEmpty(p.Monto))
                            this.AddToList(p.Monto);
                        if (!string.IsNullOrEmpty(p.NumOperacion))
                            this.AddToList(p.NumOperacion);
                        if (!string.IsNullOrEmpty(p.RfcEmisorCtaOrd))
                            this.AddToList(p.RfcEmisorCtaOrd);
                        if (!string.IsNullOrEmpty(p.NomBancoOrdExt))
                            this.AddToList(p.NomBancoOrdExt);
                        if (!string.IsNullOrEmpty(p.CtaOrdenante))
                            this.AddToList(p.CtaOrdenante);
                        if (!string.IsNullOrEmpty(p.RfcEmisorCtaBen))
                            this.AddToList(p.RfcEmisorCtaBen);
                        if (!string.IsNullOrEmpty(p.CtaBeneficiario))
                            this.AddToList(p.CtaBeneficiario);
                        if (!string.IsNullOrEmpty(p.TipoCadPago))
                            this.AddToList(p.TipoCadPago);
                        if (!string.IsNullOrEmpty(p.CertPago))
                            this.AddToList(p.CertPago);
                        if (!string.IsNullOrEmpty(p.CadPago))
                            this.AddToList(p.CadPago);
                        if (!string.IsNullOrEmpty(p.SelloPago))
                            this.AddToList(p.SelloPago);
                        // Related documents come after all payment-level values of the same
                        // payment. Documentos and Impuestos must be non-null on every payment.
                        foreach (Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado dr in p.Documentos)
                        {
                            if (!string.IsNullOrEmpty(dr.IdDocumento))
                                this.AddToList(dr.IdDocumento);
                            if (!string.IsNullOrEmpty(dr.Serie))
                                this.AddToList(dr.Serie);
                            if (!string.IsNullOrEmpty(dr.Folio))
                                this.AddToList(dr.Folio);
                            if (!string.IsNullOrEmpty(dr.MonedaDR))
                                this.AddToList(dr.MonedaDR);
                            if (!string.IsNullOrEmpty(dr.TipoCambioDR))
                                this.AddToList(dr.TipoCambioDR);
                            if (!string.IsNullOrEmpty(dr.MetodoDePagoDR))
                                this.AddToList(dr.MetodoDePagoDR);
                            if (!string.IsNullOrEmpty(dr.NumParcialidad))
                                this.AddToList(dr.NumParcialidad);
                            if (!string.IsNullOrEmpty(dr.ImpSaldoAnt))
                                this.AddToList(dr.ImpSaldoAnt);
                            if (!string.IsNullOrEmpty(dr.ImpPagado))
                                this.AddToList(dr.ImpPagado);
                            if (!string.IsNullOrEmpty(dr.ImpSaldoInsoluto))
                                this.AddToList(dr.ImpSaldoInsoluto);
                        }
                        foreach (Entities.Complementos.RecepcionPagos.CLS_Impuestos im in p.Impuestos)
                        {
                            // Each tax group adds its two totals as given, then its retentions and
                            // transfers.
                            if (!string.IsNullOrEmpty(im.TotalImpuestosRetenidos))
                                this.AddToList(im.TotalImpuestosRetenidos);
                            if (!string.IsNullOrEmpty(im.TotalImpuestosTrasladados))
                                this.AddToList(im.TotalImpuestosTrasladados);
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Retencion r in im.Retenciones)
                            {
                                if (!string.IsNullOrEmpty(r.Impuesto))
                                    this.AddToList(r.Impuesto);
                                // Retention amounts of zero are left out; positive amounts use the
                                // shared format.
                                if (r.Importe > 0)
                                    this.AddToList(r.Importe.ToString(format).Replace(",", "").Trim());
                            }
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Traslado t in im.Traslados)
                            {
                                if (!string.IsNullOrEmpty(t.Impuesto))
                                    this.AddToList(t.Impuesto);
                                if (!string.IsNullOrEmpty(t.TipoFactor))
                                    this.AddToList(t.TipoFactor);
                                // Rate or quota uses six decimals, so 0.16 becomes "0.160000". A
                                // zero rate is omitted.
                                if (t.TasaOCuota > 0)
                                    this.AddToList(t.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                if (t.Importe > 0)
                                    this.AddToList(t.Importe.ToString(format).Replace(",", "").Trim());
                            }
                        }
                    }
                }

                // Leyendas fiscales
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    // Tax legends: Version and each textoLeyenda are trimmed before the empty
                    // check and must be non-null. The fiscal provision and norm are null-checked
                    // first.
                    if(!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        this.AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());

                    foreach (Entities.Complementos.CLS_Leyenda le in comprobante.Complemento.LeyendasFiscales.Leyendas)
                    {
                        if (le.disposicionFiscal != null && !string.IsNullOrEmpty(le.disposicionFiscal.Trim()))
                            this.AddToList(le.disposicionFiscal.Trim());

                        if (le.norma != null && !string.IsNullOrEmpty(le.norma.Trim()))
                            this.AddToList(le.norma.Trim());

                        if (!string.IsNullOrEmpty(le.textoLeyenda.Trim()))
                            this.AddToList(le.textoLeyenda.Trim());
                    }
                }

                // Joins and wraps the fields: values "3.2" and "ABC" become "||3.2|ABC||". A
                // whitespace-only value passes AddToList's check and is stored as an empty string,
                // which shows up as "||" inside the chain.
                cadena = string.Concat("||", string.Join("|", this._fields.ToArray()), "||");
            }
            catch (Exception e)
            {
                // Rethrows the caught exception; nothing is cleaned up or translated here.
                throw e;
            }
            return cadena;
        }

        /// <summary>
        /// Writes a CFD version 2 namespace XML document to memory and returns its bytes. The seal
        /// must already be set on the entity, and the tax totals appear only when GeneraCadena or
        /// the caller has filled them. Emisor.DomicilioFiscal and Receptor.Domicilio are required
        /// here, unlike in GeneraCadena. Of the complements, only local taxes are serialized.
        /// </summary>
        public byte[] GeneraArchivoXml(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            byte[] buffer;
            System.Xml.XmlTextWriter writer1;
            try
            {
                // Same N{decimals} format as GeneraCadena; each formatted value also has commas
                // removed and is trimmed.
                string format = string.Format("N{0}", CantidadDecimales);
                MemoryStream stream = new MemoryStream();
                // WriteStartDocument emits an XML declaration naming the UTF-8 encoding given to
                // the writer.
                writer1 = new XmlTextWriter(stream, Encoding.UTF8);
                writer1.WriteStartDocument();
                // Set before the first element, so the whole tree is indented.
                writer1.Formatting = Formatting.Indented;
                // The root element is unprefixed and takes the default namespace declared right
                // after it, for every version value.
                writer1.WriteStartElement("Comprobante");
                // Namespace declarations are written as ordinary attributes rather than through
                // the writer's namespace support.
                writer1.WriteStartAttribute("xmlns");
                writer1.WriteString("http://www.sat.gob.mx/cfd/2");
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("xmlns:xsi");
                writer1.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                writer1.WriteEndAttribute();
                // Prefixed namespaces are declared only when the matching complement exists,
                // keeping them in step with the schemaLocation pairs added below.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    writer1.WriteStartAttribute("xmlns:implocal");
                    writer1.WriteString("http://www.sat.gob.mx/implocal");
                    writer1.WriteEndAttribute();
                }
                if (comprobante.ComplementoDetallista != null)
                {
                    writer1.WriteStartAttribute("xmlns:detallista");
                    writer1.WriteString("http://www.sat.gob.mx/detallista");
                    writer1.WriteEndAttribute();
                }
                // Version "2.0" points at the cfdv2 schema and any other version at cfdv22.
                // Complement schema pairs are appended, and the leading space is removed by Trim
                // when the attribute is written.
                string value = (comprobante.Version == "2.0") ? " http://www.sat.gob.mx/cfd/2 http://www.sat.gob.mx/sitio_internet/cfd/2/cfdv2.xsd" : (" http://www.sat.gob.mx/cfd/2 http://www.sat.gob.mx/sitio_internet/cfd/2/cfdv22.xsd");
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    value += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                }
                if (comprobante.ComplementoDetallista != null)
                {
                    value += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                }
                writer1.WriteStartAttribute("xsi:schemaLocation");
                writer1.WriteString(value.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("version");
                writer1.WriteString(comprobante.Version.Trim());
                writer1.WriteEndAttribute();
                // Serie is skipped when empty, while folio is written even when zero.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    writer1.WriteStartAttribute("serie");
                    writer1.WriteString(comprobante.Serie.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartAttribute("folio");
                writer1.WriteString(comprobante.Folio.ToString().Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("fecha");
                writer1.WriteString(comprobante.FechaFormatted.Trim());
                writer1.WriteEndAttribute();
                // Sello is trimmed without a null check, so the seal must be computed and stored
                // before this method runs.
                writer1.WriteStartAttribute("sello");
                writer1.WriteString(comprobante.Sello.Trim());
                writer1.WriteEndAttribute();
                // Approval number and year are written for every version, although GeneraCadena
                // includes them only for "2.0" and "2.2".
                writer1.WriteStartAttribute("noAprobacion");
                writer1.WriteString(comprobante.NoAprobacion.ToString().Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("anoAprobacion");
                writer1.WriteString(comprobante.AnoAprobacion.ToString().Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("formaDePago");
                writer1.WriteString(comprobante.FormaDePago.Trim());
                writer1.WriteEndAttribute();
                // NoCertificado must be non-null. The certificate attribute is skipped only when
                // Certificado equals the empty string, so Certificado must be non-null as well.
                writer1.WriteStartAttribute("noCertificado");
                writer1.WriteString(comprobante.NoCertificado.Trim());
                writer1.WriteEndAttribute();
                if (!(comprobante.Certificado == string.Empty))
                {
                    writer1.WriteStartAttribute("certificado");
                    writer1.WriteString(comprobante.Certificado.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.CondicionesDePago))
                {
                    writer1.WriteStartAttribute("condicionesDePago");
                    writer1.WriteString(comprobante.CondicionesDePago.Trim());
                    writer1.WriteEndAttribute();
                }
                // Subtotal, discount and total are always written; discount appears even when
                // zero, and the discount reason only when present.
                writer1.WriteStartAttribute("subTotal");
                writer1.WriteString(comprobante.SubTotal.ToString(format).Replace(",", "").Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("descuento");
                writer1.WriteString(comprobante.Descuento.ToString(format).Replace(",", "").Trim());
                writer1.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.MotivoDescuento))
                {
                    writer1.WriteStartAttribute("motivoDescuento");
                    writer1.WriteString(comprobante.MotivoDescuento.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartAttribute("total");
                writer1.WriteString(comprobante.Total.ToString(format).Replace(",", "").Trim());
                writer1.WriteEndAttribute();
                // For "2.2" and "3.2" the payment method is always written, even when empty; for
                // other versions only when it has text. MetodoDePago is trimmed both in the test
                // and in the value, so it must be non-null.
                if ((comprobante.Version == "2.2") || (comprobante.Version == "3.2") || !string.IsNullOrEmpty(comprobante.MetodoDePago.Trim()))
                {
                    writer1.WriteStartAttribute("metodoDePago");
                    writer1.WriteString(comprobante.MetodoDePago.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartAttribute("tipoDeComprobante");
                writer1.WriteString(comprobante.TipoDeComprobante.ToString().Trim());
                writer1.WriteEndAttribute();
                // Attributes for "2.2" and "3.2" only: original-folio data with the same not-set
                // rules as GeneraCadena, the account number, place of issue, currency and exchange
                // rate.
                if ((comprobante.Version == "2.2") || (comprobante.Version == "3.2"))
                {
                    if ((comprobante.MontoFolioFiscalOrig > 0.0))
                    {
                        writer1.WriteStartAttribute("MontoFolioFiscalOrig");
                        writer1.WriteString(comprobante.MontoFolioFiscalOrig.ToString(format).Replace(",", "").Trim());
                        writer1.WriteEndAttribute();
                    }
                    if ((comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1)))
                    {
                        writer1.WriteStartAttribute("FechaFolioFiscalOrig");
                        writer1.WriteString(this.FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                    {
                        writer1.WriteStartAttribute("SerieFolioFiscalOrig");
                        writer1.WriteString(comprobante.SerieFolioFiscalOrig.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                    {
                        writer1.WriteStartAttribute("FolioFiscalOrig");
                        writer1.WriteString(comprobante.FolioFiscalOrig.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                    {
                        writer1.WriteStartAttribute("NumCtaPago");
                        writer1.WriteString(comprobante.NumCtaPago.Trim());
                        writer1.WriteEndAttribute();
                    }
                    // LugarExpedicion is written without trimming or an empty check.
                    writer1.WriteStartAttribute("LugarExpedicion");
                    writer1.WriteString(comprobante.LugarExpedicion);
                    writer1.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(comprobante.Moneda))
                    {
                        writer1.WriteStartAttribute("Moneda");
                        writer1.WriteString(comprobante.Moneda.Trim());
                        writer1.WriteEndAttribute();
                    }
                    // Exchange rate: "1" when a payroll 1.2 complement exists; otherwise the
                    // entity rate, always for "3.2" and for other versions only when positive;
                    // nothing when hidden by configuration.
                    if (!configuracion.HideExchangeRate)
                    {
                        if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                        {
                            writer1.WriteStartAttribute("TipoCambio");
                            writer1.WriteString("1");
                            writer1.WriteEndAttribute();
                        }
                        else if ((comprobante.Version == "3.2") || (comprobante.TipoCambio > 0.0))
                        {
                            writer1.WriteStartAttribute("TipoCambio");
                            writer1.WriteString(comprobante.TipoCambio.ToString(format).Replace(",", "").Trim());
                            writer1.WriteEndAttribute();
                        }
                    }
                }
                // Issuer element with its fiscal address. Street, municipality, state, country and
                // postal code are trimmed unconditionally, so they and DomicilioFiscal must be
                // non-null.
                writer1.WriteStartElement("Emisor");
                writer1.WriteStartAttribute("rfc");
                writer1.WriteString(comprobante.Emisor.RFC.Trim());
                writer1.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    writer1.WriteStartAttribute("nombre");
                    writer1.WriteString(comprobante.Emisor.Nombre.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartElement("DomicilioFiscal");
                writer1.WriteStartAttribute("calle");
                writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Calle.Trim());
                writer1.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                {
                    writer1.WriteStartAttribute("noExterior");
                    writer1.WriteString(comprobante.Emisor.DomicilioFiscal.NoExterior.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                {
                    writer1.WriteStartAttribute("noInterior");
                    writer1.WriteString(comprobante.Emisor.DomicilioFiscal.NoInterior.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                {
                    writer1.WriteStartAttribute("colonia");
                    writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Colonia.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                {
                    writer1.WriteStartAttribute("localidad");
                    writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Localidad.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                {
                    writer1.WriteStartAttribute("referencia");
                    writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Referencia.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartAttribute("municipio");
                writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Municipio.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("estado");
                writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Estado.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("pais");
                writer1.WriteString(comprobante.Emisor.DomicilioFiscal.Pais.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("codigoPostal");
                writer1.WriteString(comprobante.Emisor.DomicilioFiscal.CodigoPostal.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteEndElement();
                // Optional place-of-issue element. Once it exists its country is required, while
                // every other part is written only when it has text.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    writer1.WriteStartElement("ExpedidoEn");
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                    {
                        writer1.WriteStartAttribute("calle");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Calle.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                    {
                        writer1.WriteStartAttribute("noExterior");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.NoExterior.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                    {
                        writer1.WriteStartAttribute("noInterior");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.NoInterior.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                    {
                        writer1.WriteStartAttribute("colonia");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Colonia.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                    {
                        writer1.WriteStartAttribute("localidad");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Localidad.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                    {
                        writer1.WriteStartAttribute("referencia");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Referencia.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                    {
                        writer1.WriteStartAttribute("municipio");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Municipio.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                    {
                        writer1.WriteStartAttribute("estado");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.Estado.Trim());
                        writer1.WriteEndAttribute();
                    }
                    writer1.WriteStartAttribute("pais");
                    writer1.WriteString(comprobante.Emisor.ExpedidoEn.Pais.Trim());
                    writer1.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                    {
                        writer1.WriteStartAttribute("codigoPostal");
                        writer1.WriteString(comprobante.Emisor.ExpedidoEn.CodigoPostal.Trim());
                        writer1.WriteEndAttribute();
                    }
                    writer1.WriteEndElement();
                }
                // The tax regime is a child element of Emisor for "2.2" and "3.2". The next
                // WriteEndElement closes Emisor.
                if ((comprobante.Version == "2.2") || (comprobante.Version == "3.2"))
                {
                    writer1.WriteStartElement("RegimenFiscal");
                    writer1.WriteStartAttribute("Regimen");
                    writer1.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                    writer1.WriteEndAttribute();
                    writer1.WriteEndElement();
                }
                writer1.WriteEndElement();
                // Receiver element. RFC, name, the Domicilio child and its country are trimmed
                // without checks and must be non-null.
                writer1.WriteStartElement("Receptor");
                writer1.WriteStartAttribute("rfc");
                writer1.WriteString(comprobante.Receptor.RFC.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartAttribute("nombre");
                writer1.WriteString(comprobante.Receptor.Nombre.Trim());
                writer1.WriteEndAttribute();
                writer1.WriteStartElement("Domicilio");
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                {
                    writer1.WriteStartAttribute("calle");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Calle.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                {
                    writer1.WriteStartAttribute("noExterior");
                    writer1.WriteString(comprobante.Receptor.Domicilio.NoExterior.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                {
                    writer1.WriteStartAttribute("noInterior");
                    writer1.WriteString(comprobante.Receptor.Domicilio.NoInterior.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                {
                    writer1.WriteStartAttribute("colonia");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Colonia.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                {
                    writer1.WriteStartAttribute("localidad");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Localidad.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                {
                    writer1.WriteStartAttribute("referencia");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Referencia.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                {
                    writer1.WriteStartAttribute("municipio");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Municipio.Trim());
                    writer1.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                {
                    writer1.WriteStartAttribute("estado");
                    writer1.WriteString(comprobante.Receptor.Domicilio.Estado.Trim());
                    writer1.WriteEndAttribute();
                }
                writer1.WriteStartAttribute("pais");
                writer1.WriteString(comprobante.Receptor.Domicilio.Pais.Trim());
                writer1.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                {
                    writer1.WriteStartAttribute("codigoPostal");
                    writer1.WriteString(comprobante.Receptor.Domicilio.CodigoPostal.Trim());
                    writer1.WriteEndAttribute();
                }
                // Closes Domicilio and then Receptor; the nesting depends on this exact order of
                // end calls.
                writer1.WriteEndElement();
                writer1.WriteEndElement();
                // One Concepto element per concept. The quantity is always the entity value here,
                // whereas GeneraCadena writes "1" under payroll 1.2, and the amount always uses
                // the caller's decimals.
                writer1.WriteStartElement("Conceptos");
                foreach (ConceptoEntity c in comprobante.Conceptos)
                {
                    writer1.WriteStartElement("Concepto");
                    writer1.WriteStartAttribute("cantidad");
                    writer1.WriteString(c.Cantidad.ToString(format).Replace(",", "").Trim());
                    writer1.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(c.Unidad))
                    {
                        writer1.WriteStartAttribute("unidad");
                        writer1.WriteString(c.Unidad.Trim());
                        writer1.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(c.NoIdentificacion))
                    {
                        writer1.WriteStartAttribute("noIdentificacion");
                        writer1.WriteString(c.NoIdentificacion.Trim());
                        writer1.WriteEndAttribute();
                    }
                    writer1.WriteStartAttribute("descripcion");
                    writer1.WriteString(c.Descripcion.Trim());
                    writer1.WriteEndAttribute();
                    writer1.WriteStartAttribute("valorUnitario");
                    writer1.WriteString(c.ValorUnitario.ToString(format).Replace(",", "").Trim());
                    writer1.WriteEndAttribute();
                    writer1.WriteStartAttribute("importe");
                    writer1.WriteString(c.Importe.ToString(format).Replace(",", "").Trim());
                    writer1.WriteEndAttribute();
                    // Customs and property-account children are nested inside their concept. Their
                    // values are trimmed without checks and must be non-null.
                    if ((c.InformacionAduanera != null && (c.InformacionAduanera.Count > 0)))
                    {
                        foreach (InformacionAduaneraEntity ia in c.InformacionAduanera)
                        {
                            writer1.WriteStartElement("InformacionAduanera");
                            writer1.WriteStartAttribute("numero");
                            writer1.WriteString(ia.Numero.Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteStartAttribute("fecha");
                            writer1.WriteString(ia.Fecha.Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteStartAttribute("aduana");
                            writer1.WriteString(ia.Aduana.Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteEndElement();
                        }
                    }
                    if (c.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity cp in c.CuentaPredial)
                        {
                            writer1.WriteStartElement("CuentaPredial");
                            writer1.WriteStartAttribute("numero");
                            writer1.WriteString(cp.CuentaPredial.Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteEndElement();
                        }
                    }
                    writer1.WriteEndElement();
                }
                writer1.WriteEndElement();
                // The Impuestos element is always written and stays empty when the entity has no
                // taxes.
                writer1.WriteStartElement("Impuestos");
                if (comprobante.Impuestos != null)
                {
                    // Totals appear only when they hold values and their lists are non-empty;
                    // calling GeneraCadena first supplies the values. Retenciones and Traslados
                    // must be non-null when Impuestos is set.
                    if ((comprobante.Impuestos.TotalImpuestosRetenidos.HasValue && (comprobante.Impuestos.Retenciones.Count > 0)))
                    {
                        writer1.WriteStartAttribute("totalImpuestosRetenidos");
                        writer1.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(format).Replace(",", "").Trim());
                        writer1.WriteEndAttribute();
                    }
                    if ((comprobante.Impuestos.TotalImpuestosTrasladados.HasValue && (comprobante.Impuestos.Traslados.Count > 0)))
                    {
                        writer1.WriteStartAttribute("totalImpuestosTrasladados");
                        writer1.WriteString(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(format).Replace(",", "").Trim());
                        writer1.WriteEndAttribute();
                    }
                    // Retentions and transfers are wrapped in container elements only when their
                    // lists have entries.
                    if ((comprobante.Impuestos.Retenciones.Count > 0))
                    {
                        writer1.WriteStartElement("Retenciones");
                        foreach (RetencionEntity r in comprobante.Impuestos.Retenciones)
                        {
                            writer1.WriteStartElement("Retencion");
                            writer1.WriteStartAttribute("impuesto");
                            writer1.WriteString(r.Impuesto.ToString().Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteStartAttribute("importe");
                            writer1.WriteString(r.Importe.ToString(format).Replace(",", "").Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteEndElement();
                        }
                        writer1.WriteEndElement();
                    }
                    if ((comprobante.Impuestos.Traslados.Count > 0))
                    {
                        writer1.WriteStartElement("Traslados");
                        foreach (TrasladoEntity t in comprobante.Impuestos.Traslados)
                        {
                            writer1.WriteStartElement("Traslado");
                            writer1.WriteStartAttribute("impuesto");
                            writer1.WriteString(t.Impuesto.ToString().Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteStartAttribute("tasa");
                            writer1.WriteString(t.Tasa.ToString(format).Replace(",", "").Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteStartAttribute("importe");
                            writer1.WriteString(t.Importe.ToString(format).Replace(",", "").Trim());
                            writer1.WriteEndAttribute();
                            writer1.WriteEndElement();
                        }
                        writer1.WriteEndElement();
                    }
                }
                writer1.WriteEndElement();
                // The Complemento element is emitted only for local taxes; other complements on
                // the entity are not written by this method.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    writer1.WriteStartElement("Complemento");
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        // Same condition as GeneraCadena's local-tax block; after GeneraCadena has
                        // run, both totals hold values.
                        if ((comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue || comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue))
                        {
                            writer1.WriteStartElement("implocal:ImpuestosLocales");
                            writer1.WriteStartAttribute("version");
                            writer1.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            writer1.WriteEndAttribute();
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue)
                            {
                                writer1.WriteStartAttribute("TotaldeRetenciones");
                                writer1.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                                writer1.WriteEndAttribute();
                            }
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue)
                            {
                                writer1.WriteStartAttribute("TotaldeTraslados");
                                writer1.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                                writer1.WriteEndAttribute();
                            }
                            // Unlike GeneraCadena, every local entry is written here, including
                            // ones with an empty name or a zero amount. Both lists must be
                            // non-null, and rates and amounts use two decimals.
                            if ((comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0))
                            {
                                foreach (RetencionLocalEntity rl in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    writer1.WriteStartElement("implocal:RetencionesLocales");
                                    writer1.WriteStartAttribute("ImpLocRetenido");
                                    writer1.WriteString(rl.ImpLocRetenido.Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteStartAttribute("TasadeRetencion");
                                    writer1.WriteString(rl.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteStartAttribute("Importe");
                                    writer1.WriteString(rl.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteEndElement();
                                }
                            }
                            if ((comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0))
                            {
                                foreach (TrasladoLocalEntity tl in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    writer1.WriteStartElement("implocal:TrasladosLocales");
                                    writer1.WriteStartAttribute("ImpLocTrasladado");
                                    writer1.WriteString(tl.ImpLocTrasladado.Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteStartAttribute("TasadeTraslado");
                                    writer1.WriteString(tl.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteStartAttribute("Importe");
                                    writer1.WriteString(tl.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer1.WriteEndAttribute();
                                    writer1.WriteEndElement();
                                }
                            }
                            writer1.WriteEndElement();
                        }
                    }
                    writer1.WriteEndElement();
                }
                // Closes the root element, which is still open at this point.
                writer1.WriteEndElement();
                // Closing flushes the writer into the memory stream; MemoryStream.ToArray still
                // returns the bytes after the stream is closed.
                writer1.Close();
                buffer = stream.ToArray();
            }
            catch (Exception e)
            {
                throw e;
            }
            return buffer;
        }

        /// <summary>
        /// Collects the names of missing required values and throws one exception listing them all,
        /// for example "Faltan Campos mandatorios: Folio, Receptor.RFC". Most string checks compare
        /// with string.Empty, so a null value passes them; only payment method, tax regime and
        /// concept unit use IsNullOrEmpty. Returns normally when nothing is missing.
        /// </summary>
        public void VerificarCamposMandatorios(ComprobanteEntity comprobante, ConfiguracionEntity configuracion)
        {
            try
            {
                List<string> lstMissingFields = new List<string>();
                if ((comprobante != null))
                {
                    if ((comprobante.Version == string.Empty))
                    {
                        lstMissingFields.Add("Version");
                    }
                    if ((comprobante.FechaFormatted == string.Empty))
                    {
                        lstMissingFields.Add("Fecha");
                    }
                    // Folio and the approval number and year must be positive for "2.0" and "2.2".
                    if (((comprobante.Version == "2.0") || (comprobante.Version == "2.2")))
                    {
                        if ((comprobante.Folio <= 0))
                        {
                            lstMissingFields.Add("Folio");
                        }
                    }
                    if (((comprobante.Version == "2.0") || (comprobante.Version == "2.2")))
                    {
                        if ((comprobante.NoAprobacion <= 0))
                        {
                            lstMissingFields.Add("NoAprobacion");
                        }
                    }
                    if (((comprobante.Version == "2.0") || (comprobante.Version == "2.2")))
                    {
                        if ((comprobante.AnoAprobacion <= 0))
                        {
                            lstMissingFields.Add("AnoAprobacion");
                        }
                    }
                    if ((comprobante.FormaDePago == string.Empty))
                    {
                        lstMissingFields.Add("FormaDePago");
                    }
                    if ((comprobante.NoCertificado == string.Empty))
                    {
                        lstMissingFields.Add("NoCertificado");
                    }
                    if (((comprobante.Version == "2.2") || (comprobante.Version == "3.2")))
                    {
                        if ((string.IsNullOrEmpty(comprobante.MetodoDePago)))
                        {
                            lstMissingFields.Add("MetodoDePago");
                        }
                    }
                    if ((comprobante.Emisor != null))
                    {
                        if ((comprobante.Emisor.RFC == string.Empty))
                        {
                            lstMissingFields.Add("Emisor.RFC");
                        }
                        // The issuer name is required only for "2.0" and "3.0". Address parts are
                        // checked only when DomicilioFiscal exists, so a missing address is not
                        // reported.
                        if (((comprobante.Version == "2.0") || (comprobante.Version == "3.0")))
                        {
                            if ((comprobante.Emisor.Nombre == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.Nombre");
                            }
                        }
                        if ((comprobante.Emisor.DomicilioFiscal != null))
                        {
                            if ((comprobante.Emisor.DomicilioFiscal.Calle == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.DomicilioFiscal.Calle");
                            }
                            if ((comprobante.Emisor.DomicilioFiscal.Municipio == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.DomicilioFiscal.Municipio");
                            }
                            if ((comprobante.Emisor.DomicilioFiscal.Estado == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.DomicilioFiscal.Estado");
                            }
                            if ((comprobante.Emisor.DomicilioFiscal.Pais == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.DomicilioFiscal.Pais");
                            }
                            if ((comprobante.Emisor.DomicilioFiscal.CodigoPostal == string.Empty))
                            {
                                lstMissingFields.Add("Emisor.DomicilioFiscal.CodigoPostal");
                            }
                        }
                    }
                    else
                    {
                        lstMissingFields.Add("Emisor");
                    }
                    if (((comprobante.Version == "2.2") || (comprobante.Version == "3.2")))
                    {
                        // The regime is checked only when Emisor exists; a missing Emisor has
                        // already been reported above.
                        if ((comprobante.Emisor != null && string.IsNullOrEmpty(comprobante.Emisor.RegimenFiscal)))
                        {
                            lstMissingFields.Add("Emisor.RegimenFiscal");
                        }
                    }
                    if ((comprobante.Receptor != null))
                    {
                        if ((comprobante.Receptor.RFC == string.Empty))
                        {
                            lstMissingFields.Add("Receptor.RFC");
                        }
                        // The receiver country is checked only when a domicile exists.
                        if ((comprobante.Receptor.Domicilio != null && (comprobante.Receptor.Domicilio.Pais == string.Empty)))
                        {
                            lstMissingFields.Add("Receptor.Domicilio.Pais");
                        }
                    }
                    else
                    {
                        lstMissingFields.Add("Receptor");
                    }
                    if ((comprobante.Conceptos != null && (comprobante.Conceptos.Count > 0)))
                    {
                        // Each concept adds its own entry, so two concepts with zero quantity list
                        // "concepto.Cantidad" twice.
                        foreach (ConceptoEntity c in comprobante.Conceptos)
                        {
                            if ((c.Cantidad == 0))
                            {
                                lstMissingFields.Add("concepto.Cantidad");
                            }
                            if (((comprobante.Version == "2.2") || (comprobante.Version == "3.2")))
                            {
                                if ((string.IsNullOrEmpty(c.Unidad)))
                                {
                                    lstMissingFields.Add("concepto.Unidad");
                                }
                            }
                            if ((c.Descripcion == string.Empty))
                            {
                                lstMissingFields.Add("concepto.Descripcion");
                            }
                        }
                    }
                    else
                    {
                        lstMissingFields.Add("Conceptos");
                    }
                    if ((comprobante.Impuestos != null))
                    {
                        if (((comprobante.Impuestos.Retenciones != null) && (comprobante.Impuestos.Retenciones.Count > 0)))
                        {
                            foreach (RetencionEntity r in comprobante.Impuestos.Retenciones)
                            {
                                // A retention with a zero amount is reported; transfers are not
                                // checked.
                                if ((r.Importe == 0))
                                {
                                    lstMissingFields.Add("retencion.Importe");
                                }
                            }
                        }
                    }
                }
                else
                {
                    lstMissingFields.Add("Comprobante");
                }
                if ((lstMissingFields.Count > 0))
                {
                    // Names are joined with ", " in the order they were checked.
                    throw new Exception(("Faltan Campos mandatorios: " + string.Join(", ", lstMissingFields.ToArray())));
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        public string GetArchivoXmlEx(byte[] xml)
        {
            try
            {
                // Decodes the bytes as UTF-8. This encoder does not throw on invalid bytes; it
                // substitutes replacement characters.
                return new UTF8Encoding().GetString(xml);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void GrabarArchivoXml(string xmlFilePath, byte[] xml)
        {
            try
            {
                // Creates the file or truncates an existing one, then writes the bytes unchanged.
                BinaryWriter writer1 = new BinaryWriter(new FileStream(xmlFilePath, FileMode.Create, FileAccess.ReadWrite));
                writer1.Write(xml);
                writer1.Close();
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        private void AddToList(string field)
        {
            // Drops null and empty values and trims the rest before appending. A value of only
            // spaces passes this check and is stored as an empty string.
            if ((!string.IsNullOrEmpty(field)))
            {
                this._fields.Add(field.Trim());
            }
        }

        /// <summary>
        /// Removes pipes, which separate fields in the original string. It turns tab, vertical tab,
        /// line feed, carriage return, form feed, NUL and slash into spaces, trims, and collapses
        /// runs of spaces. "Pago 1/2\t|parcial" becomes "Pago 1 2 parcial". Null or empty input is
        /// returned as is.
        /// </summary>
        private string EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
                Field = Field.Replace("|", "");
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\v", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                Field = Field.Replace("\0", " ");
                Field = Field.Replace("/", " ");
                Field = Field.Trim();
                // Replacing double spaces until none remain reduces any run to a single space; a
                // run of four takes two passes.
                while (Field.Contains("  "))
                    Field = Field.Replace("  ", " ");
            }
            return Field;
        }

        /// <summary>
        /// Cleans text fields in place and returns the same instance; null input returns null. Only
        /// the fields listed are changed. Complements other than payroll, notary and partial
        /// construction services keep their text as given. Running this before GeneraCadena keeps
        /// pipes in the data out of the original string.
        /// </summary>
        public ComprobanteEntity VerificaCaracteresEspeciales(ComprobanteEntity Comprobante, ConfiguracionEntity configuracion)
        {
            if (Comprobante != null)
            {
                Comprobante.CondicionesDePago = this.EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);
                Comprobante.FormaDePago = this.EliminaCaracteresEspeciales(Comprobante.FormaDePago);
                Comprobante.MetodoDePago = this.EliminaCaracteresEspeciales(Comprobante.MetodoDePago);
                Comprobante.NumCtaPago = this.EliminaCaracteresEspeciales(Comprobante.NumCtaPago);
                Comprobante.MotivoDescuento = this.EliminaCaracteresEspeciales(Comprobante.MotivoDescuento);
                Comprobante.Serie = this.EliminaCaracteresEspeciales(Comprobante.Serie);
                Comprobante.LugarExpedicion = this.EliminaCaracteresEspeciales(Comprobante.LugarExpedicion);
                // Issuer name, RFC and both addresses are cleaned only when their objects exist.
                // Nulls pass through EliminaCaracteresEspeciales unchanged.
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Nombre = this.EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    Comprobante.Emisor.RFC = this.EliminaCaracteresEspeciales(Comprobante.Emisor.RFC);
                    if (Comprobante.Emisor.DomicilioFiscal != null)
                    {
                        Comprobante.Emisor.DomicilioFiscal.Calle = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Calle);
                        Comprobante.Emisor.DomicilioFiscal.CodigoPostal = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.CodigoPostal);
                        Comprobante.Emisor.DomicilioFiscal.Colonia = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Colonia);
                        Comprobante.Emisor.DomicilioFiscal.Estado = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Estado);
                        Comprobante.Emisor.DomicilioFiscal.Localidad = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Localidad);
                        Comprobante.Emisor.DomicilioFiscal.Municipio = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Municipio);
                        Comprobante.Emisor.DomicilioFiscal.NoExterior = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.NoExterior);
                        Comprobante.Emisor.DomicilioFiscal.NoInterior = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.NoInterior);
                        Comprobante.Emisor.DomicilioFiscal.Pais = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Pais);
                        Comprobante.Emisor.DomicilioFiscal.Referencia = this.EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Referencia);
                    }
                    if (Comprobante.Emisor.ExpedidoEn != null)
                    {
                        Comprobante.Emisor.ExpedidoEn.Calle = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Calle);
                        Comprobante.Emisor.ExpedidoEn.CodigoPostal = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.CodigoPostal);
                        Comprobante.Emisor.ExpedidoEn.Colonia = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Colonia);
                        Comprobante.Emisor.ExpedidoEn.Estado = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Estado);
                        Comprobante.Emisor.ExpedidoEn.Localidad = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Localidad);
                        Comprobante.Emisor.ExpedidoEn.Municipio = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Municipio);
                        Comprobante.Emisor.ExpedidoEn.NoExterior = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.NoExterior);
                        Comprobante.Emisor.ExpedidoEn.NoInterior = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.NoInterior);
                        Comprobante.Emisor.ExpedidoEn.Pais = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Pais);
                        Comprobante.Emisor.ExpedidoEn.Referencia = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Referencia);
                        Comprobante.Emisor.ExpedidoEn.LugarExpedicion = this.EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.LugarExpedicion);
                    }
                }
                // Regime and original serie are cleaned only for "2.2" and "3.2".
                if (Comprobante.Version == "2.2" || Comprobante.Version == "3.2")
                {
                    if (Comprobante.Emisor != null && Comprobante.Emisor.RegimenFiscal != null)
                    {
                        Comprobante.Emisor.RegimenFiscal = this.EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                    }
                    if (Comprobante.SerieFolioFiscalOrig != null)
                    {
                        Comprobante.SerieFolioFiscalOrig = this.EliminaCaracteresEspeciales(Comprobante.SerieFolioFiscalOrig);
                    }
                }
                if (Comprobante.Receptor != null)
                {
                    Comprobante.Receptor.Nombre = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                    Comprobante.Receptor.RFC = this.EliminaCaracteresEspeciales(Comprobante.Receptor.RFC);
                    if (Comprobante.Receptor.Domicilio != null)
                    {
                        Comprobante.Receptor.Domicilio.Calle = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Calle);
                        Comprobante.Receptor.Domicilio.CodigoPostal = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.CodigoPostal);
                        Comprobante.Receptor.Domicilio.Colonia = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Colonia);
                        Comprobante.Receptor.Domicilio.Estado = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Estado);
                        Comprobante.Receptor.Domicilio.Localidad = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Localidad);
                        Comprobante.Receptor.Domicilio.Municipio = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Municipio);
                        Comprobante.Receptor.Domicilio.NoExterior = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.NoExterior);
                        Comprobante.Receptor.Domicilio.NoInterior = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.NoInterior);
                        Comprobante.Receptor.Domicilio.Pais = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Pais);
                        Comprobante.Receptor.Domicilio.Referencia = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Referencia);
                    }
                }
                // Description, identification and unit are cleaned for every concept. Of the
                // customs data, only the office is cleaned; number and date are kept as given.
                if ((Comprobante.Conceptos != null && (Comprobante.Conceptos.Count > 0)))
                {
                    foreach (ConceptoEntity c in Comprobante.Conceptos)
                    {
                        c.Descripcion = this.EliminaCaracteresEspeciales(c.Descripcion);
                        c.NoIdentificacion = this.EliminaCaracteresEspeciales(c.NoIdentificacion);
                        c.Unidad = this.EliminaCaracteresEspeciales(c.Unidad);
                        if ((c.InformacionAduanera != null && (c.InformacionAduanera.Count > 0)))
                        {
                            foreach (InformacionAduaneraEntity ia in c.InformacionAduanera)
                            {
                                ia.Aduana = this.EliminaCaracteresEspeciales(ia.Aduana);
                            }
                        }
                    }
                }
                // Older payroll complement: the header text plus perception, deduction and
                // overtime keys. The final assignment stores the same object back on the
                // complement.
                if ((Comprobante.Complemento != null && (Comprobante.Complemento.NominaEntity != null)))
                {
                    NominaEntity nomina = Comprobante.Complemento.NominaEntity;
                    nomina.Curp = this.EliminaCaracteresEspeciales(nomina.Curp);
                    nomina.Departamento = this.EliminaCaracteresEspeciales(nomina.Departamento);
                    nomina.PeriodicidadPago = this.EliminaCaracteresEspeciales(nomina.PeriodicidadPago);
                    nomina.Puesto = this.EliminaCaracteresEspeciales(nomina.Puesto);
                    nomina.RegistroPatronal = this.EliminaCaracteresEspeciales(nomina.RegistroPatronal);
                    nomina.TipoContrato = this.EliminaCaracteresEspeciales(nomina.TipoContrato);
                    nomina.TipoJornada = this.EliminaCaracteresEspeciales(nomina.TipoJornada);
                    nomina.Version = this.EliminaCaracteresEspeciales(nomina.Version);
                    // PersepcionEntity and DeduccionEntity must be non-null when their parent
                    // objects exist, because Count is read directly.
                    if ((nomina.PercepcionesEntity != null && (nomina.PercepcionesEntity.PersepcionEntity.Count > 0)))
                    {
                        foreach (PercepcionEntity p in nomina.PercepcionesEntity.PersepcionEntity)
                        {
                            p.Clave = this.EliminaCaracteresEspeciales(p.Clave);
                            p.Concepto = this.EliminaCaracteresEspeciales(p.Concepto);
                        }
                    }
                    if ((nomina.DeduccionesEntity != null && (nomina.DeduccionesEntity.DeduccionEntity.Count > 0)))
                    {
                        foreach (DeduccionEntity d in nomina.DeduccionesEntity.DeduccionEntity)
                        {
                            d.Clave = this.EliminaCaracteresEspeciales(d.Clave);
                            d.Concepto = this.EliminaCaracteresEspeciales(d.Concepto);
                        }
                    }
                    if ((nomina.HorasExtraEntity != null && (nomina.HorasExtraEntity.Count > 0)))
                    {
                        foreach (HoraExtraEntity h in nomina.HorasExtraEntity)
                        {
                            h.TipoHoras = this.EliminaCaracteresEspeciales(h.TipoHoras);
                        }
                    }
                    Comprobante.Complemento.NominaEntity = nomina;
                }
                if ((Comprobante.Complemento != null && (Comprobante.Complemento.NominaEntity12 != null)))
                {
                    // Builds a new list holding the same cleaned objects in the same order, then
                    // assigns it to the complement in place of the old list.
                    List<Entities.Complementos.Nomina12.NominaEntity> lstNomina12 = new List<Entities.Complementos.Nomina12.NominaEntity>();
                    foreach (Entities.Complementos.Nomina12.NominaEntity nomina in Comprobante.Complemento.NominaEntity12)
                    {
                        nomina.TipoNomina = this.EliminaCaracteresEspeciales(nomina.TipoNomina);
                        if (nomina.Emisor != null)
                        {
                            nomina.Emisor.Curp = this.EliminaCaracteresEspeciales(nomina.Emisor.Curp);
                            nomina.Emisor.RegistroPatronal = this.EliminaCaracteresEspeciales(nomina.Emisor.RegistroPatronal);
                            nomina.Emisor.RfcPatronOrigen = this.EliminaCaracteresEspeciales(nomina.Emisor.RfcPatronOrigen);
                            if (nomina.Emisor.EntidadSNCF != null)
                            {
                                nomina.Emisor.EntidadSNCF.OrigenRecurso = this.EliminaCaracteresEspeciales(nomina.Emisor.EntidadSNCF.OrigenRecurso);
                            }
                        }
                        if (nomina.Receptor != null)
                        {
                            nomina.Receptor.Antigüedad = this.EliminaCaracteresEspeciales(nomina.Receptor.Antigüedad);
                            nomina.Receptor.Banco = this.EliminaCaracteresEspeciales(nomina.Receptor.Banco);
                            nomina.Receptor.ClaveEntFed = this.EliminaCaracteresEspeciales(nomina.Receptor.ClaveEntFed);
                            nomina.Receptor.CuentaBancaria = this.EliminaCaracteresEspeciales(nomina.Receptor.CuentaBancaria);
                            nomina.Receptor.Curp = this.EliminaCaracteresEspeciales(nomina.Receptor.Curp);
                            // Department and job title are cleaned first and then passed through
                            // PatronSAT. PatronSAT keeps only whitelisted characters found within
                            // the first 100 positions.
                            nomina.Receptor.Departamento = this.PatronSAT(this.EliminaCaracteresEspeciales(nomina.Receptor.Departamento), 100);
                            nomina.Receptor.NumEmpleado = this.EliminaCaracteresEspeciales(nomina.Receptor.NumEmpleado);
                            nomina.Receptor.NumSeguridadSocial = this.EliminaCaracteresEspeciales(nomina.Receptor.NumSeguridadSocial);
                            nomina.Receptor.PeriodicidadPago = this.EliminaCaracteresEspeciales(nomina.Receptor.PeriodicidadPago);
                            nomina.Receptor.Puesto = this.PatronSAT(this.EliminaCaracteresEspeciales(nomina.Receptor.Puesto), 100);
                            nomina.Receptor.RiesgoPuesto = this.EliminaCaracteresEspeciales(nomina.Receptor.RiesgoPuesto);
                            nomina.Receptor.Sindicalizado = this.EliminaCaracteresEspeciales(nomina.Receptor.Sindicalizado);
                            nomina.Receptor.TipoContrato = this.EliminaCaracteresEspeciales(nomina.Receptor.TipoContrato);
                            nomina.Receptor.TipoJornada = this.EliminaCaracteresEspeciales(nomina.Receptor.TipoJornada);
                            nomina.Receptor.TipoRegimen = this.EliminaCaracteresEspeciales(nomina.Receptor.TipoRegimen);
                            if ((nomina.Receptor.SubContrataciones != null && (nomina.Receptor.SubContrataciones.Count > 0)))
                            {
                                foreach (Entities.Complementos.Nomina12.SubContratacionEntity sc in nomina.Receptor.SubContrataciones)
                                {
                                    sc.RfcLabora = this.EliminaCaracteresEspeciales(sc.RfcLabora);
                                }
                            }
                        }
                        if ((nomina.Percepciones != null && (nomina.Percepciones.Percepciones != null && (nomina.Percepciones.Percepciones.Count > 0))))
                        {
                            foreach (Entities.Complementos.Nomina12.PercepcionEntity p in nomina.Percepciones.Percepciones)
                            {
                                p.TipoPercepcion = this.EliminaCaracteresEspeciales(p.TipoPercepcion);
                                p.Clave = this.EliminaCaracteresEspeciales(p.Clave);
                                // The order is reversed here: PatronSAT filters and cuts the raw
                                // concept first, then the cleanup runs. The 100-position limit is
                                // therefore counted on the raw text.
                                p.Concepto = this.EliminaCaracteresEspeciales(this.PatronSAT(p.Concepto, 100));
                                if ((p.HorasExtra != null))
                                {
                                    foreach (Entities.Complementos.Nomina12.HorasExtraEntity he in p.HorasExtra)
                                    {
                                        he.TipoHoras = this.EliminaCaracteresEspeciales(he.TipoHoras);
                                    }
                                }

                            }
                        }
                        if ((nomina.Deducciones != null && (nomina.Deducciones.Deducciones != null && (nomina.Deducciones.Deducciones.Count > 0))))
                        {
                            foreach (Entities.Complementos.Nomina12.DeduccionEntity d in nomina.Deducciones.Deducciones)
                            {
                                d.TipoDeduccion = this.EliminaCaracteresEspeciales(d.TipoDeduccion);
                                d.Clave = this.EliminaCaracteresEspeciales(d.Clave);
                                // Deduction concepts are cleaned first and then limited, like
                                // department and job title.
                                d.Concepto = this.PatronSAT(this.EliminaCaracteresEspeciales(d.Concepto), 100);
                            }
                        }
                        if ((nomina.OtrosPagos != null && (nomina.OtrosPagos.Count > 0)))
                        {
                            foreach (Entities.Complementos.Nomina12.OtroPagoEntity op in nomina.OtrosPagos)
                            {
                                op.TipoOtroPago = this.EliminaCaracteresEspeciales(op.TipoOtroPago);
                                op.Clave = this.EliminaCaracteresEspeciales(op.Clave);
                                op.Concepto = this.EliminaCaracteresEspeciales(op.Concepto);
                            }
                        }
                        // Incapacities are cleaned whenever the list exists, even when it is
                        // empty.
                        if ((nomina.Incapacidades != null))
                        {
                            foreach (Entities.Complementos.Nomina12.IncapacidadEntity i in nomina.Incapacidades)
                            {
                                i.TipoIncapacidad = this.EliminaCaracteresEspeciales(i.TipoIncapacidad);
                            }
                        }
                        lstNomina12.Add(nomina);
                    }
                    Comprobante.Complemento.NominaEntity12 = lstNomina12;
                }
                // Notary complement: version, property addresses, notary identity and the seller
                // and buyer names, RFCs and CURPs. Percentages and amounts are not text and are
                // left alone.
                if (Comprobante.Complemento != null && Comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    Entities.NotariosPublicosEntity.NotariosPublicosEntity notariosPublicosEntity = Comprobante.Complemento.NotariosPublicosEntity;
                    if(notariosPublicosEntity.Version != null)
                    {
                        notariosPublicosEntity.Version = this.EliminaCaracteresEspeciales(notariosPublicosEntity.Version);
                    }
                    if(notariosPublicosEntity.DescInmuebles != null)
                    {
                        foreach (Entities.NotariosPublicosEntity.DescInmueble dI in notariosPublicosEntity.DescInmuebles)
                        {
                            dI.Calle = this.EliminaCaracteresEspeciales(dI.Calle);
                            dI.CodigoPostal = this.EliminaCaracteresEspeciales(dI.CodigoPostal);
                            dI.Estado = this.EliminaCaracteresEspeciales(dI.Estado);
                            dI.Localidad = this.EliminaCaracteresEspeciales(dI.Localidad);
                            dI.Municipio = this.EliminaCaracteresEspeciales(dI.Municipio);
                            dI.NoExterior = this.EliminaCaracteresEspeciales(dI.NoExterior);
                            dI.NoInterior = this.EliminaCaracteresEspeciales(dI.NoInterior);
                            dI.Pais = this.EliminaCaracteresEspeciales(dI.Pais);
                            dI.Referencia = this.EliminaCaracteresEspeciales(dI.Referencia);
                            dI.TipoInmueble = this.EliminaCaracteresEspeciales(dI.TipoInmueble);
                        }
                    }
                    if(notariosPublicosEntity.DatosNotario != null)
                    {
                        notariosPublicosEntity.DatosNotario.Adscripcion = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosNotario.Adscripcion);
                        notariosPublicosEntity.DatosNotario.CURP = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosNotario.CURP);
                        notariosPublicosEntity.DatosNotario.EntidadFederativa = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosNotario.EntidadFederativa);
                    }
                    if(notariosPublicosEntity.DatosEnajenante != null)
                    {
                        notariosPublicosEntity.DatosEnajenante.CoproSocConyugalE = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.CoproSocConyugalE);
                        if(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.CURP = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.CURP);
                            notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.Nombre = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.Nombre);
                            notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.RFC = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosEnajenante.DatosUnEnajenante.RFC);
                        }
                        if(notariosPublicosEntity.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach(Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notariosPublicosEntity.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                datosEnajenanteCopSC.ApellidoMaterno = this.EliminaCaracteresEspeciales(datosEnajenanteCopSC.ApellidoMaterno);
                                datosEnajenanteCopSC.ApellidoPaterno = this.EliminaCaracteresEspeciales(datosEnajenanteCopSC.ApellidoPaterno);
                                datosEnajenanteCopSC.CURP = this.EliminaCaracteresEspeciales(datosEnajenanteCopSC.CURP);
                                datosEnajenanteCopSC.Nombre = this.EliminaCaracteresEspeciales(datosEnajenanteCopSC.Nombre);
                                datosEnajenanteCopSC.RFC = this.EliminaCaracteresEspeciales(datosEnajenanteCopSC.RFC);

                            }
                        }
                    }
                    if(notariosPublicosEntity.DatosAdquiriente != null)
                    {
                        notariosPublicosEntity.DatosAdquiriente.CoproSocConyugalE = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.CoproSocConyugalE);
                        if(notariosPublicosEntity.DatosAdquiriente.DatosAdquirientesCopSC!= null)
                        {
                            foreach(Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in notariosPublicosEntity.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                datosAdquirientesCopSC.ApellidoMaterno = this.EliminaCaracteresEspeciales(datosAdquirientesCopSC.ApellidoMaterno);
                                datosAdquirientesCopSC.ApellidoPaterno = this.EliminaCaracteresEspeciales(datosAdquirientesCopSC.ApellidoPaterno);
                                datosAdquirientesCopSC.CURP = this.EliminaCaracteresEspeciales(datosAdquirientesCopSC.CURP);
                                datosAdquirientesCopSC.Nombre = this.EliminaCaracteresEspeciales(datosAdquirientesCopSC.Nombre);
                                datosAdquirientesCopSC.RFC = this.EliminaCaracteresEspeciales(datosAdquirientesCopSC.RFC);
                            }
                        }
                        if(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.CURP = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.CURP);
                            notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.Nombre = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.RFC = this.EliminaCaracteresEspeciales(notariosPublicosEntity.DatosAdquiriente.DatosUnAdquiriente.RFC);
                        }
                    }


                }

                // Partial construction services: version, permit number and the property address,
                // which is cleaned only when Inmueble exists.
                if(Comprobante.Complemento != null && Comprobante.Complemento.ServiciosParcialesContruccion!= null && Comprobante.Complemento.ServiciosParcialesContruccion.Count>0)
                {
                    foreach(Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity servParcialConstruccion in Comprobante.Complemento.ServiciosParcialesContruccion)
                    {
                        servParcialConstruccion.Version = this.EliminaCaracteresEspeciales(servParcialConstruccion.Version);
                        servParcialConstruccion.NumPerLicoAut = this.EliminaCaracteresEspeciales(servParcialConstruccion.NumPerLicoAut);
                        if(servParcialConstruccion.Inmueble != null)
                        {
                            Entities.Servicios_parciales_construccion.CLS_Inmueble inmueble = servParcialConstruccion.Inmueble;
                            inmueble.Calle = this.EliminaCaracteresEspeciales(inmueble.Calle);
                            inmueble.CodigoPostal = this.EliminaCaracteresEspeciales(inmueble.CodigoPostal);
                            inmueble.Colonia = this.EliminaCaracteresEspeciales(inmueble.Colonia);
                            inmueble.Estado = this.EliminaCaracteresEspeciales(inmueble.Estado);
                            inmueble.Localidad = this.EliminaCaracteresEspeciales(inmueble.Localidad);
                            inmueble.Municipio = this.EliminaCaracteresEspeciales(inmueble.Municipio);
                            inmueble.NoExterior = this.EliminaCaracteresEspeciales(inmueble.NoExterior);
                            inmueble.NoInterior = this.EliminaCaracteresEspeciales(inmueble.NoInterior);
                            inmueble.Referencia = this.EliminaCaracteresEspeciales(inmueble.Referencia);
                        }
                        
                    }
                }

            }
            return Comprobante;
        }

        /// <summary>
        /// Keeps, from the first Longitud characters, those in the allowed set (letters, digits,
        /// space, Ñ, accented vowels, ü and some punctuation) and drops the rest, so the result can
        /// be shorter than Longitud. Dropped characters still use up positions. "Bono (anual) #2"
        /// with Longitud 100 becomes "Bono anual 2". Null or empty input returns an empty string.
        /// </summary>
        public string PatronSAT(string Concepto, int Longitud)
        {
            string Caracteres = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789 Ññ!%'&\"\u00b4-:;<=>{}@_,\\~áéíóúÁÉÍÓÚüÜ";
            string Valor = "";
            if (!string.IsNullOrEmpty(Concepto))
            {
                for (int i = 0; i < Concepto.Length; i++)
                {
                    // The loop visits every character; this check skips those past Longitud.
                    if (i < Longitud)
                    {
                        if (Caracteres.Contains(Concepto[i].ToString()))
                        {
                            Valor += Concepto[i].ToString();
                        }
                    }
                }
            }

            return Valor;
        }

        /// <summary>
        /// Reads the stamp attributes from the first element named "tfd:TimbreFiscalDigital". When
        /// that element has no FechaTimbrado, it reads from the first unprefixed
        /// "TimbreFiscalDigital" instead. Missing attributes come back as empty strings, and the
        /// date keeps its default. Empty input throws.
        /// </summary>
        public TimbreFiscalDigitalEntity GetTimbreFiscalDigital(string CFDXML)
        {
            if ((!string.IsNullOrEmpty(CFDXML)))
            {
                XmlDocument xml = new XmlDocument();
                xml.LoadXml(CFDXML);
                TimbreFiscalDigitalEntity Timbre = new TimbreFiscalDigitalEntity();
                string nodeName = "tfd:TimbreFiscalDigital";
                string @string = this.GetAttributeFromNode(xml, nodeName, "FechaTimbrado");
                if (string.IsNullOrEmpty(@string))
                {
                    @string = this.GetAttributeFromNode(xml, "TimbreFiscalDigital", "FechaTimbrado");
                    // The unprefixed name is used for the remaining attributes only when the
                    // fallback found a date. Otherwise the prefixed name stays in use and the
                    // other attributes are read from it.
                    if (!string.IsNullOrEmpty(@string)) { nodeName = "TimbreFiscalDigital"; };
                }
                if (!string.IsNullOrEmpty(@string) && @string != null)
                {
                    // DateTime.Parse uses the current culture and throws on text it cannot read.
                    Timbre.FechaTimbrado = DateTime.Parse(@string);
                }
                Timbre.noCertificadoSAT = this.GetAttributeFromNode(xml, nodeName, "noCertificadoSAT");
                Timbre.selloCFD = this.GetAttributeFromNode(xml, nodeName, "selloCFD");
                Timbre.selloSAT = this.GetAttributeFromNode(xml, nodeName, "selloSAT");
                Timbre.UUID = this.GetAttributeFromNode(xml, nodeName, "UUID");
                return Timbre;
            }
            else
            {
                throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");
            }
        }

        /// <summary>
        /// Picks the element name by a plain text search of the XML: a document containing
        /// "pagos10:Pago" uses that prefix, any other "pago10:Pago". Only the first payment element
        /// is read, and only its date, amount, currency and payment form.
        /// </summary>
        public CLS_Pago GetPago(string CFDXML)
        {
            if ((!string.IsNullOrEmpty(CFDXML)))
            {
                XmlDocument xml = new XmlDocument();
                xml.LoadXml(CFDXML);
                CLS_Pago pago = new CLS_Pago();
                string nodeName = "";
                if (CFDXML.Contains("pagos10:Pago"))
                    nodeName = "pagos10:Pago";
                else
                    nodeName = "pago10:Pago";
                pago.FechaPago = this.GetAttributeFromNode(xml, nodeName, "FechaPago");
                pago.Monto = this.GetAttributeFromNode(xml, nodeName, "Monto");
                pago.MonedaP = this.GetAttributeFromNode(xml, nodeName, "MonedaP");
                pago.FormaDePagoP = this.GetAttributeFromNode(xml, nodeName, "FormaDePagoP");
                return pago;
            }

            throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");
        }

        public CLS_Pago GetPago20(string CFDXML)
        {
            // Reads the same four attributes from the first "pago20:Pago" element. Text that is
            // not XML makes LoadXml throw.
            if ((!string.IsNullOrEmpty(CFDXML)))
            {
                XmlDocument xml = new XmlDocument();
                xml.LoadXml(CFDXML);
                CLS_Pago pago = new CLS_Pago();
                string nodeName = "";
                if (CFDXML.Contains("pago20:Pagos"))
                    nodeName = "pago20:Pago";
                else
                    nodeName = "pago20:Pago";
                pago.FechaPago = this.GetAttributeFromNode(xml, nodeName, "FechaPago");
                pago.Monto = this.GetAttributeFromNode(xml, nodeName, "Monto");
                pago.MonedaP = this.GetAttributeFromNode(xml, nodeName, "MonedaP");
                pago.FormaDePagoP = this.GetAttributeFromNode(xml, nodeName, "FormaDePagoP");
                return pago;
            }

            throw new Exception("No recibí los parámetros necesarios para ejecutar esta función.");
        }

        /// <summary>
        /// Returns the value of the first root attribute whose name matches ignoring case, or an
        /// empty string when none matches. The full name is compared, so "xmlns:xsi" must be given
        /// with its prefix. A null document or an empty name throws ArgumentException.
        /// </summary>
        public string GetDocumentAttribute(XmlDocument Document, string AttributeName)
        {
            string attribute;
            if ((Document != null) && (!string.IsNullOrEmpty(AttributeName)))
            {
                string str = "";
                if ((Document.DocumentElement != null) && ((Document.DocumentElement.Attributes != null) && (Document.DocumentElement.Attributes.Count > 0)))
                {
                    foreach (XmlAttribute attribute2 in Document.DocumentElement.Attributes)
                    {
                        if (string.Compare(AttributeName, attribute2.Name, true) == 0)
                        {
                            str = attribute2.Value;
                            break;
                        }
                    }
                }
                attribute = str;
            }
            else
            {
                throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");
            }
            return attribute;
        }

        /// <summary>
        /// GetElementsByTagName matches the qualified name as written, so the prefix in NodeName
        /// must equal the one used in the document. Only the first matching element is searched,
        /// and its attribute names are compared ignoring case. A missing element or attribute gives
        /// an empty string.
        /// </summary>
        public string GetAttributeFromNode(XmlDocument Document, string NodeName, string AttributeName)
        {
            string attribute;
            if ((Document != null) && ((!string.IsNullOrEmpty(NodeName) && !string.IsNullOrEmpty(AttributeName))))
            {
                string str = "";
                XmlNodeList elementsByTagName = Document.GetElementsByTagName(NodeName);
                if (((elementsByTagName != null) && ((elementsByTagName.Count > 0) && ((elementsByTagName.Item(0).Attributes != null) && (elementsByTagName.Item(0).Attributes.Count > 0)))))
                {
                    foreach (XmlAttribute attribute2 in elementsByTagName.Item(0).Attributes)
                    {
                        if (string.Compare(AttributeName, attribute2.Name, true) == 0)
                        {
                            str = attribute2.Value;
                            break;
                        }
                    }
                }
                attribute = str;
            }
            else
            {
                throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");
            }
            return attribute;
        }

        /// <summary>
        /// Checks a base64 seal over the UTF-8 bytes of the original string with the certificate's
        /// RSA public key. It tries MD5, SHA1 and SHA256 in that order and returns the name of the
        /// last one that verified, or an empty string when none did. A missing file, an empty
        /// string or an empty seal throws before any key work.
        /// </summary>
        public string ValidateData(string CertificateFileName, string OriginalString, string DigitalSeal)
        {
            if ((string.IsNullOrEmpty(CertificateFileName) || !File.Exists(CertificateFileName)))
            {
                throw new Exception(string.Format("El archivo de certificado es inválido. {0}", CertificateFileName));
            }
            if (string.IsNullOrEmpty(OriginalString))
            {
                throw new Exception("El parámetro de cadena original es inválido.");
            }
            if (string.IsNullOrEmpty(DigitalSeal))
            {
                throw new Exception("El parámetro de sello digital es inválido.");
            }
            string str6 = "";
            // First path: parse the certificate with BouncyCastle and copy its RSA exponent and
            // modulus into a .NET provider.
            X509CertificateParser parser = new X509CertificateParser();
            X509Certificate certificate;
            System.Security.Cryptography.X509Certificates.X509Certificate certificate2;
            FirebirdCryptography cryptography = new FirebirdCryptography();
            RSACryptoServiceProvider provider = null;
            try
            {
                certificate = parser.ReadCertificate(File.ReadAllBytes(CertificateFileName));
                // The cast fails for a non-RSA key and sends control to the fallback path below.
                Org.BouncyCastle.Crypto.Parameters.RsaKeyParameters rsaKeyParameters = (Org.BouncyCastle.Crypto.Parameters.RsaKeyParameters)certificate.GetPublicKey();
                // ToByteArrayUnsigned drops the leading sign byte a BigInteger may carry, giving
                // the plain big-endian bytes RSAParameters expects.
                RSAParameters rsaParameters = new RSAParameters
                {
                    Exponent = rsaKeyParameters.Exponent.ToByteArrayUnsigned(),
                    Modulus = rsaKeyParameters.Modulus.ToByteArrayUnsigned()
                };
                provider = new RSACryptoServiceProvider();
                provider.ImportParameters(rsaParameters);
            }
            catch (Exception exception)
            {
                try
                {
                    // Fallback: load the file with the .NET certificate class and let the
                    // cryptography helper build the provider. Both failure paths inside the
                    // fallback end in the outer catch, which reports the message of the first
                    // failure.
                    certificate2 = new System.Security.Cryptography.X509Certificates.X509Certificate(CertificateFileName);
                    try
                    {
                        provider = cryptography.GetPublicKeyFromX509Certificate(certificate2);
                    }
                    catch (Exception exception3)
                    {
                        throw new Exception(string.Format("Error al validar la encriptación del certificado, {0}", exception3.Message), exception3);
                    }
                }
                catch (Exception)
                {
                    throw new Exception(string.Format("Error al validar la encriptación del certificado, {0}", exception.Message), exception);
                }
            }
            // Reached only when one of the two paths has produced no exception; a null provider
            // still stops here.
            if ((provider == null))
            {
                throw new Exception("Certificado no válido");
            }
            UTF8Encoding encoding = new UTF8Encoding();
            byte[] bytes = encoding.GetBytes(OriginalString);
            // Convert.FromBase64String runs outside the try, so a malformed seal surfaces as a
            // FormatException rather than as the wrapped error below.
            byte[] signature = Convert.FromBase64String(DigitalSeal);
            try
            {
                string str = "MD5";
                // MapNameToOID turns each algorithm name into the OID that VerifyData expects. A
                // failed check leaves the earlier result in place.
                if ((provider.VerifyData(bytes, CryptoConfig.MapNameToOID(str), signature) == true))
                {
                    str6 = str;
                }
                str = "SHA1";
                if ((provider.VerifyData(bytes, CryptoConfig.MapNameToOID(str), signature) == true))
                {
                    str6 = str;
                }
                str = "SHA256";
                if ((provider.VerifyData(bytes, CryptoConfig.MapNameToOID(str), signature) == true))
                {
                    str6 = str;
                }
            }
            catch (Exception exception4)
            {
                throw new Exception("Error al validar el sello", exception4);
            }
            return str6;
        }

        public bool ValidateCertificate(string CertificateFileName)
        {
            bool flag;
            try
            {
                // Returns true when the .NET certificate constructor can load the file and false
                // on any exception. Expiry, chain and key type are not checked.
                new System.Security.Cryptography.X509Certificates.X509Certificate(CertificateFileName);
                flag = true;
            }
            catch
            {
                flag = false;
            }
            return flag;
        }

        /// <summary>
        /// Cancelación de CFD v.3.3 con servicio Edicom
        /// </summary>
        /// <param name="user">Usuario</param>
        /// <param name="pass">Contraseña</param>
        /// <param name="rfc">RFC Emisor</param>
        /// <param name="uuid">UUID</param>
        /// <param name="pfx">BLOB Certificado Pfx</param>
        /// <param name="pfxPassword">Contraseña Certificado Pfx</param>
        /// <param name="AcuseXml">Cadena XML de Cancelación (Acuse)</param>
        /// <returns>Acuse de cancelación y Acuse XML enviado por variable</returns>
        public string EdicomCancelaCFDI(string user, string pass, string rfc, string[] uuid, byte[] pfx, string pfxPassword, out string AcuseXml)
        {
            // Sends the cancellation and returns the base64 acknowledgement as received. The
            // decoded copy in AcuseXml uses ASCII, so any byte above 127 becomes '?'. An empty
            // acknowledgement gives an empty AcuseXml.
            string result = "";
            using (CFDIEdicom.CFDiService service = new CFDIEdicom.CFDiService())
            {
                CFDIEdicom.CancelaResponse response = service.cancelaCFDi(user, pass, rfc, uuid, pfx, pfxPassword);
                result = response.ack;
                if (!string.IsNullOrEmpty(response.ack))
                {
                    byte[] data = Convert.FromBase64String(response.ack);
                    ASCIIEncoding enc = new ASCIIEncoding();
                    AcuseXml = enc.GetString(data);
                }
                else
                {
                    AcuseXml = "";
                }
            }

            return result;
        }

        /// <summary>
        /// Cancelación y consulta de estatus de cancelación con PAC EcoDex, enviar el modo en producción
        /// </summary>
        /// <param name="rfc">RFC Emisor</param>
        /// <param name="uuid">UUID a Cancelar</param>
        /// <param name="IdIntegrator">Idintegración recibida por el PAC</param>
        /// <param name="EnProduccion">True: En producción, False: En pruebas</param>
        /// <returns>True: Cancelación aceptada, False: Falló la cancelación</returns>
        public bool EcoDexCancelaCFDI(string rfc, string uuid, string IdIntegrator, bool EnProduccion)
        {
            // A random non-negative int is drawn once and passed to both the token call and the
            // cancel call, so both calls see the same value. Returns true only when the cancel
            // call reports true.
            Int64 curTime = (new Random()).Next();
            string Token = CFD3.CreateToken(rfc, curTime, IdIntegrator, "", EnProduccion);
            //espera la respuesta de cancelacion
            if (CFD3.CancelTimbre(rfc, Token, curTime, uuid, EnProduccion) == true)
            {
                return true;
            };
            return false;
        }

        /// <summary>
        /// Cancelación y consulta de estatus de cancelación con PAC EcoDex V.2
        /// </summary>
        /// <param name="rfc">RFC Emisor</param>
        /// <param name="uuid">UUID a Cancelar</param>
        /// <param name="IdIntegrator">Idintegración recibida por el PAC</param>
        /// <param name="EnProduccion">True: En producción, False: En pruebas</param>
        /// <returns>True: Cancelación aceptada, False: Falló la cancelación</returns>
        public bool EcoDexCancelaCFDIex(string rfc, string uuid, string IdIntegrator, bool EnProduccion)
        {
            // Sends a single UUID to the stamping client's cancel call and returns true once that
            // call completes. Any exception returns false, including a UUID that Guid.Parse
            // rejects. The random number travels by reference with the request.
            Int64 curTime = (new Random()).Next();
            try
            {
                string Token = CFD3.EncodeTo64("<ECODEX_INTEGRATOR_ID>");
                List<Guid> uuidList = new List<Guid>();
                Guid UUID;
                UUID = new Guid();
                UUID = Guid.Parse(uuid);
                uuidList.Add(UUID);
                using (Ecodex.Real.Timbrado.TimbradoClient cancel = new Ecodex.Real.Timbrado.TimbradoClient())
                {
                    //espera la respuesta de cancelacion
                    cancel.CancelaTimbrado(Token, uuidList.ToArray(), rfc, ref curTime);
                    return true;
                }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Cancelar timbre de ComercioDigital apartir del XML
        /// </summary>
        /// <param name="username">Usuario</param>
        /// <param name="password">Password/Contraseña</param>
        /// <param name="xml">CFDI a cancelar</param>
        /// <returns>Acuse: Cancelación aceptada, Lanza exepción: Falló la cancelación</returns>
        public string ComercioDigitalCancelaCFDI(string username, string password, string xml)
        {
            string acuse = "";
            string result = "";
            // Upper-cases every "utf-8" in the text, not only the one in the declaration, then
            // trims before sending.
            xml = xml.Replace("utf-8", "UTF-8").Trim();
            result = lib_rest2.H.ws_cancela(username, password, xml, out acuse);
            // An empty result means the cancellation was accepted, and the acknowledgement is
            // returned. Any other result text is thrown with a prefix.
            if (result == "")
            {
                return acuse;
            }
            throw new Exception(string.Format("ComercioDigital.Resultado: {0}", result));
        }

        public string ComercioDigitalCancelaCFDI(string username, string password, string RFC, string UUID, string PassPrivada, byte[] Key, byte[] Cer)
        {
            string result = "";
            result = lib_rest2.H.cancela_uuid(username, password, RFC, UUID, Cer, Key, PassPrivada, false, false);
            // Success requires a result that starts with "OK" in any letter case. A one-character
            // result makes Substring throw ArgumentOutOfRangeException instead of the prefixed
            // exception.
            if (result != string.Empty && (string.Compare(result.Substring(0, 2), "OK", true) == 0))
            {
                return result;
            }
            throw new Exception(string.Format("ComercioDigital.Resultado: {0}", result));
        }

        /// <summary>
        /// Cancelar timbre de ComercioDigital 3.3 apartir del UUID
        /// </summary>
        /// <param name="username">Usuario</param>
        /// <param name="password">Password/Contraseña</param>
        /// <returns>String: Cancelación aceptada, Lanza exepción: Falló la cancelación</returns>
        public string ComercioDigitalCancelaCFDI33(bool EnProduccion, string username, string password, string tipo2, string rfcEmisor, string uuid, string pve, string b64Key, string b64Cert, string emailE, string emailR, out string acuse)
        {
            int result;
            string code;
            cte_cancNS.cte_canc ws = new cte_cancNS.cte_canc(EnProduccion, username, password);
            // The credentials sent are read back from the service object's Tusr and Tpass. The
            // numeric result is received, but only the code text decides success, by the same "OK"
            // prefix rule as above.
            ws.cancelarPorUUIDconCSD(tipo2, ws.Tusr, ws.Tpass, rfcEmisor, uuid, pve, b64Key, b64Cert, emailE, emailR, out result, out code, out acuse);
            if (code != string.Empty && (string.Compare(code.Substring(0, 2), "OK", true) == 0))
            {
                return code;
            }
            throw new Exception(string.Format("ComercioDigital.Resultado: {0}", code));
        }

        /// <summary>
        /// Cancelar timbre de CFDI v.3.3 con Facturación Inteligente
        /// </summary>
        /// <param name="user">Usuario</param>
        /// <param name="pass">Contraseña</param>
        /// <param name="rfc">RFC Emisor</param>
        /// <param name="uuid">UUID CFDI</param>
        /// <param name="pfx">Certificado Pfx</param>
        /// <param name="pfxPassword">Contraseña pfx</param>
        /// <param name="AcuseXml">Acuse Cancelacion XML enviado por parametro</param>
        public string FacturaInteligenteCancelaCFDI(string user, string pass, string rfc, string[] uuid, byte[] pfx, string pfxPassword, out string AcuseXml)
        {

            using (CFDIFacturaInteligente.FI_TFD timbrar = new CFDIFacturaInteligente.FI_TFD())
            {
                // Método de cancelación
                string[] resCancel = timbrar.CancelarCFDI(user, pass, rfc, uuid, Convert.ToBase64String(pfx), pfxPassword);
                // The first array element is taken as the acknowledgement and returned both as the
                // result and in AcuseXml. An empty array throws IndexOutOfRangeException.
                AcuseXml = resCancel.GetValue(0).ToString();

            }

            return AcuseXml;
        }

        public string FactureHoyCancelaCFDI(string user, string pass, string rfcEmisor, string UUID, byte[] CertFile, byte[] PrivateKeyFile, string KeyPassword, out string acuseXml)
        {
            string result = "";
            acuseXml = "";
            return result;
        }

        /// <summary>
        /// Cancelar timbre de FACTUREHOY apartir del UUID.
        /// NO utiliza acuse de recibo. Valido para CFD 2.2 y 3.3
        /// </summary>
        /// <param name="user">Usuario</param>
        /// <param name="pass">Password/Contraseña</param>
        /// <param name="UUIDs">String CFDI cancelar</param>
        public string FactureHoyCancelaCFDI(string user, string pass, string[] UUIDs, string KeyEncode)
        {
            // Returns an empty string on success. A response flagged as an error is thrown as an
            // exception carrying the service message.
            string result = "";

            try
            {
                KeyEncode = "<FACTUREHOY_PRIVATE_KEY_BASE64>";
                CFDIFactureHoy.WsEmisionTimbradoService ws = new CFDIFactureHoy.WsEmisionTimbradoService();
                CFDIFactureHoy.wsResponseBO resp = ws.Cancelar(user, pass, UUIDs, KeyEncode);
                if (resp.isError)
                {
                    result = resp.message;
                    throw new Exception(resp.message);
                }
            }
            catch (Exception ex)
            {
                result = ex.Message;
                throw ex;
            }
            return result;
        }

        /// <summary>
        /// Cancelar timbre de FACTUREHOY apartir del UUID.
        /// NO utiliza acuse de recibo. Valido para CFD 2.2 y 3.3
        /// </summary>
        /// <param name="user">Usuario</param>
        /// <param name="pass">Password/Contraseña</param>
        /// <param name="UUIDs">String CFDI cancelar</param>
        public string FactureHoyCancelaCFDI(string user, string pass, string[] UUIDs, byte[] pfxFile)
        {
            // Same flow as the overload above, with the PFX bytes passed through CFD3.EncodeTo64
            // before sending.
            string result = "";

            try
            {
                CFDIFactureHoy.WsEmisionTimbradoService ws = new CFDIFactureHoy.WsEmisionTimbradoService();
                CFDIFactureHoy.wsResponseBO resp = ws.Cancelar(user, pass, UUIDs, CFD3.EncodeTo64(pfxFile));
                if (resp.isError)
                {
                    result = resp.message;
                    throw new Exception(resp.message);
                }
            }
            catch (Exception ex)
            {
                result = ex.Message;
                throw ex;
            }
            return result;
        }

        /// <summary>
        /// Cancelación de CFDI con InvoiceOne.
        /// </summary>
        /// <param name="user">Usuario</param>
        /// <param name="pass">Password/Contraseña</param>
        /// <param name="UUIDs">Listado de CFDIs a cancelar</param>
        /// <returns>OK: Cancelación aceptada</returns>
        public string InvoiceOneCancelaCFDI(string user, string pass, string rfcEmisor, string[] UUIDs, byte[] pfxFile, string passpfx, out string acusexml)
        {
            string result = "";

            try
            {

                // Guid.TryParse leaves Guid.Empty in the slot of any text it cannot parse, so the
                // array always has one entry per input.
                Guid[] gUUIDs = new Guid[UUIDs.Length];
                for (int i = 0; i < UUIDs.Length; i++)
                    Guid.TryParse(UUIDs[i], out gUUIDs[i]);
                CFDIInvoiceOne.TimbreCFDI ws = new CFDIInvoiceOne.TimbreCFDI();
                CFDIInvoiceOne.IOAcuseCancelacion resp = ws.cancelaCFDI(user, pass, rfcEmisor, gUUIDs, CFD3.EncodeTo64(pfxFile), passpfx);
                acusexml = resp.XmlAcuse;
                // Collects the status names of all items not reported as cancelled and throws them
                // concatenated. When there are none, "OK" is returned and acusexml holds the
                // acknowledgement XML.
                for (int i = 0; i < resp.ComprobantesCancelado.Length; i++)
                {
                    if (resp.ComprobantesCancelado[i].Cancelado != CFDIInvoiceOne.EnumCancelado.Cancelado)
                    {
                        result += resp.ComprobantesCancelado[i].Cancelado.ToString();
                    }
                }

                if (!string.IsNullOrEmpty(result))
                {
                    throw new Exception(result);
                }

                result = "OK";
            }
            catch (Exception ex)
            {
                result = ex.Message;
                throw ex;
            }
            return result;
        }

        public string FormatDateISO8601(DateTime dDate)
        {
            // The "s" pattern yields yyyy-MM-ddTHH:mm:ss with a T and hyphens under any culture.
            // The result has no fraction of a second and no time zone.
            return dDate.ToString("s").Replace(' ', 'T').Replace('/', '-');
        }

        /// <summary>
        /// Cancels one UUID, sending receiver RFC, total and document type. Codes 0, 901, 902 and
        /// 903 are treated as answers and mapped to status fields; any other code throws with
        /// AcuseInfo as the message. The numeric code is kept in ExtraValue and the information
        /// text in CodigoEstatus.
        /// </summary>
        public CfdiStatusInfo ComercioDigitalCancelaCFDI33(bool EnProduccion, string User, string Pass, string tipo2, string rfcEmisor, string uuid, string pve, string b64Key, string b64Cert, string emailE, string emailR, string rfcReceptor, double total, string tipoComprobante)
        {
            try
            {
                int Code = 999;
                string AcuseInfo, AcuseXml;
                cte_cancNS.cte_canc ws = new cte_cancNS.cte_canc(EnProduccion, User, Pass);
                // The total is turned into text with the current culture's default number format.
                ws.cancelarPorUUIDconCSD(tipo2, ws.Tusr, ws.Tpass, rfcEmisor, uuid, pve, b64Key, b64Cert, emailE, emailR, rfcReceptor, total.ToString(), tipoComprobante, out Code, out AcuseInfo, out AcuseXml);
                switch (Code)
                {
                    case 0:
                    case 901:
                    case 902:
                    case 903:
                        break;
                    default:
                        throw new Exception(AcuseInfo);
                }

                CfdiStatusInfo resp = new CfdiStatusInfo();
                resp.PAC = "ComercioDigital";
                resp.Fecha = DateTime.Now;
                resp.UUID = uuid;
                resp.RfcEmisor = rfcEmisor;
                resp.RfcReceptor = rfcReceptor;
                resp.CodigoEstatus = AcuseInfo;

                // Code 0 sets only the cancellation status. 901 and 902 set
                // cancellable-with-acceptance plus in-progress or rejected. 903 sets not
                // cancellable and leaves the cancellation status empty.
                switch (Code)
                {
                    case 0:
                        resp.EstatusCancelacion = "Cancelado";
                        break;
                    case 901:
                        resp.EsCancelable = "Cancelable con aceptación";
                        resp.EstatusCancelacion = "En proceso";
                        break;
                    case 902:
                        resp.EsCancelable = "Cancelable con aceptación";
                        resp.EstatusCancelacion = "Rechazo cancelación";
                        break;
                    case 903:
                        resp.EsCancelable = "No cancelable";
                        break;
                }

                resp.AcuseXml = AcuseXml;
                resp.ExtraValue = Code;

                return resp;
            }
            catch (Exception ex)
            {
                // Any failure, including the status exception above, is rethrown with the method
                // name in front of its message; only the message is carried over.
                throw new Exception(string.Format("ComercioDigitalCancelaCFDI33: {0}", ex.Message));
            }
        }

        public CfdiStatusInfo InvoiceOneCancelaCFDI(bool EnProduccion, string User, string Pass, string RFCEmisor, string RFCReceptor, double Total, string UUID, byte[] pfxFile, string pfxPassword, string motivo, string folioSustitucion)
        {
            try
            {
                // Wraps the single UUID in an array, calls the list version and returns its first
                // record, or null when the service returned none.
                if (string.IsNullOrWhiteSpace(UUID))
                {
                    throw new Exception("No se ha indicado el UUID a cancelar.");
                }

                string[] listaUUIDs = new string[] { UUID };
                List<CfdiStatusInfo> lista = InvoiceOneCancelaCFDI(EnProduccion, User, Pass, RFCEmisor, RFCReceptor, Total, listaUUIDs, pfxFile, pfxPassword, motivo, folioSustitucion);
                if (lista != null && lista.Count > 0)
                {
                    return lista[0];
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneCancelaCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Validates the inputs and removes duplicate UUIDs. It then sends the first distinct UUID,
        /// with reason and replacement folio, to the production or test operation and turns each
        /// returned folio into a status record.
        /// </summary>
        private List<CfdiStatusInfo> InvoiceOneCancelaCFDI(bool EnProduccion, string User, string Pass, string RFCEmisor, string RFCReceptor, double Total, string[] ListaUUIDs, byte[] pfxFile, string pfxPassword, string motivo, string folioSustitucion)
        {
            CFDIInvoiceOneCancelacion.Cancelacion ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(RFCEmisor))
                {
                    throw new Exception("No se ha indicado el RFC del emisor.");
                }
                if (string.IsNullOrWhiteSpace(RFCReceptor))
                {
                    throw new Exception("No se ha indicado el RFC del receptor.");
                }
                if (pfxFile == null || pfxFile.Length == 0)
                {
                    throw new Exception("No se ha recibido el archivo PFX (Certificado)");
                }
                if (string.IsNullOrWhiteSpace(pfxPassword))
                {
                    throw new Exception("No se ha indicado la contraseña del archivo PFX (Certificado)");
                }

                // Duplicates are removed while first occurrences keep their order, so "A","B","A"
                // becomes "A","B".
                List<string> ArrayUUIDsUnico = new List<string>();
                foreach (string uuid in ListaUUIDs)
                {
                    if (!ArrayUUIDsUnico.Contains(uuid))
                    {
                        ArrayUUIDsUnico.Add(uuid);
                    }
                }
                ListaUUIDs = ArrayUUIDsUnico.ToArray();

                // Building this array also validates the request. It throws when the reason is
                // "01" with more than one UUID, and when a UUID or the replacement folio is not a
                // valid Guid.
                CFDIInvoiceOneCancelacion.UUIDaCancelar[] ArrayUUIDs = GetInvoiceOneCfdiToCancelArray(ListaUUIDs, motivo, folioSustitucion);

                ws = new CFDIInvoiceOneCancelacion.Cancelacion();
                CFDIInvoiceOneCancelacion.RespuestaCancelaCFDI resp;
                if (EnProduccion)//modo produccion
                {
                    // Only ListaUUIDs[0] is sent, with the total as current-culture text and the
                    // PFX encoded as base64.
                    resp = ws.CancelaCFDIConsultaSAT(User, Pass, RFCEmisor, RFCReceptor, Total.ToString(), ListaUUIDs[0], motivo, folioSustitucion, Convert.ToBase64String(pfxFile), pfxPassword);
                }
                else //modo pruebas
                {
                    resp = ws.TestCancelaCFDIConsultaSAT(User, Pass, RFCEmisor, RFCReceptor, Total.ToString(), ListaUUIDs[0], motivo, folioSustitucion, Convert.ToBase64String(pfxFile), pfxPassword);
                }

                List<CfdiStatusInfo> lista = new List<CfdiStatusInfo>();
                if (resp != null)
                {
                    foreach (CFDIInvoiceOneCancelacion.RespuestaCancelaCFDIFolio uuid in resp.Folios)
                    {
                        // A folio whose state is Cancelado or PreviamenteCancelado is reported as
                        // "Cancelado"; any other state is reported as "Vigente". Every record
                        // carries the response's acknowledgement XML.
                        CfdiStatusInfo info = new CfdiStatusInfo()
                        {
                            PAC = "InvoiceOne",
                            Fecha = DateTime.Now,
                            UUID = uuid.UUID.ToString(),
                            CodigoEstatus = uuid.Estado,
                            Estatus = uuid.Estado == CFDIInvoiceOneCancelacion.EnumCancelado.Cancelado.ToString() || uuid.Estado == CFDIInvoiceOneCancelacion.EnumCancelado.PreviamenteCancelado.ToString() ? "Cancelado" : "Vigente",
                            AcuseXml = resp.AcuseXML
                        };
                        lista.Add(info);
                    }
                }

                return lista;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneCancelaCFDI: {0}", ex.Message));
            }
            finally
            {
                // Once created, the service proxy is disposed on every exit path, including
                // exceptions.
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        private CFDIInvoiceOneCancelacion.UUIDaCancelar[] GetInvoiceOneCfdiToCancelArray(string[] ListaUUIDs, string motivo, string folioSustitucion)
        {
            // Reason "01" allows only one UUID per request; with more, the method throws before
            // any service call.
            if (motivo == "01" && ListaUUIDs.Length > 1)
            {
                throw new Exception("No se puede cancelar mas de una factura por el motivo [01] Comprobantes emitidos con errores con relación");
            }

            // An empty replacement folio is sent as null. Any other text must parse as a Guid, or
            // the Guid constructor throws FormatException.
            Guid? folioSustitionGui = string.IsNullOrEmpty(folioSustitucion) ? null : (Guid?)new Guid(folioSustitucion);
            return ListaUUIDs.Select(uuid => new CFDIInvoiceOneCancelacion.UUIDaCancelar { UUID = new Guid(uuid), MotivoCancelacion = motivo, FolioSustitucion = folioSustitionGui }).ToArray();
        }

        /// <param name="EnProduccion">True: Planchado en producción</param>
        /// <param name="AceptaCancelacion">True: Aceptar cancelación, False: Rechazar cancelación</param>
        private List<CfdiStatusInfo> InvoiceOneRespuestaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDs, byte[] pfxFile, string pfxPassword, bool AceptaCancelacion)
        {
            // Receiver-side answer to pending cancellations. It validates the inputs, removes
            // duplicate UUIDs, then calls accept or reject in production or test according to the
            // two flags. Each returned folio becomes a record carrying the response date and code
            // plus the per-folio answer.
            CFDIInvoiceOneConsultaSat.ConsultaSat ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(RFCReceptor))
                {
                    throw new Exception("No se ha recibido el RFC del receptor.");
                }
                if (pfxFile == null || pfxFile.Length == 0)
                {
                    throw new Exception("No se ha recibido el archivo PFX (Certificado)");
                }
                if (string.IsNullOrWhiteSpace(pfxPassword))
                {
                    throw new Exception("No se ha recibido la contraseña del certificado.");
                }

                if (ListaUUIDs == null || ListaUUIDs.Length == 0)
                {
                    throw new Exception("No se ha recibido ningún UUID para aceptar la cancelación");
                }

                // Same order-keeping duplicate removal as in the cancellation method, so the
                // service receives each UUID once.
                List<string> ArrayUUIDsUnico = new List<string>();
                foreach (string uuid in ListaUUIDs)
                {
                    if (!ArrayUUIDsUnico.Contains(uuid))
                    {
                        ArrayUUIDsUnico.Add(uuid);
                    }
                }
                ListaUUIDs = ArrayUUIDsUnico.ToArray();

                ws = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaCancelacionesPendientes resp = null;
                if (AceptaCancelacion)
                {
                    if (EnProduccion)
                    {
                        resp = ws.AceptaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    }
                    else
                    {
                        resp = ws.TestAceptaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    }
                }
                else
                {
                    if (EnProduccion)
                    {
                        resp = ws.RechazaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    }
                    else
                    {
                        resp = ws.TestRechazaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    }
                }
                List<CfdiStatusInfo> lista = new List<CfdiStatusInfo>();
                if (resp != null)
                {
                    foreach (CFDIInvoiceOneConsultaSat.ProcesarRespuestaFolio respUuid in resp.Folios)
                    {
                        CfdiStatusInfo info = new CfdiStatusInfo()
                        {
                            PAC = "InvoiceOne",
                            Fecha = resp.Fecha,
                            UUID = respUuid.UUID,
                            CodigoEstatus = resp.CodEstatus,
                            EstatusCancelacion = respUuid.Respuesta
                        };
                        lista.Add(info);
                    }
                }
                return lista;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneRespuestaCancelacion: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        /// <summary>
        /// Método para aceptar la cancelación de un CFDI a través del InvoiceOne
        /// </summary>
        public List<CfdiStatusInfo> InvoiceOneAceptaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDsAceptados, byte[] pfxFile, string pfxPassword)
        {
            try
            {
                // Accept path of the shared routine; its exceptions get a second prefix with this
                // method's name.
                return InvoiceOneRespuestaCancelacion(EnProduccion, User, Pass, RFCReceptor, ListaUUIDsAceptados, pfxFile, pfxPassword, true);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneAceptaCancelacion: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Método para rechazar la cancelación de un CFDI a través del InvoiceOne
        /// </summary>
        public List<CfdiStatusInfo> InvoiceOneRechazaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDsRechazados, byte[] pfxFile, string pfxPassword)
        {
            try
            {
                // Reject path of the shared routine, wrapped the same way.
                return InvoiceOneRespuestaCancelacion(EnProduccion, User, Pass, RFCReceptor, ListaUUIDsRechazados, pfxFile, pfxPassword, false);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneRechazaCancelacion: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Método para obtener la lista de UUIDs que se le han solicitado cancelar a un RFC
        /// </summary>
        public List<string> InvoiceOneCancelacionesPendientesPorResponder(bool EnProduccion, string User, string Pass, string RFC)
        {
            // Returns the UUIDs the service lists as pending for the RFC. Returns null when the
            // service gives no response, and an empty list when the response has no UUIDs.
            CFDIInvoiceOneConsultaSat.ConsultaSat ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(RFC))
                {
                    throw new Exception("No se ha recibido el RFC a consultar.");
                }

                ws = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaConsultaCancelacionesPendientes resp = null;
                if (EnProduccion)
                {
                    resp = ws.ConsultaCancelacionesPendientes(User, Pass, RFC);
                }
                else
                {
                    resp = ws.TestConsultaCancelacionesPendientes(User, Pass, RFC);
                }
                List<string> lista = null;
                if (resp != null)
                {
                    lista = new List<string>();
                    foreach (string uuid in resp.UUID)
                    {
                        lista.Add(uuid);
                    }
                }
                return lista;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneCancelacionesPendientesPorResponder: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public CfdiStatusInfo InvoiceOneConsultaCFDI(bool EnProduccion, string User, string Pass, string UUID, string RFCEmisor, string RFCReceptor, double Total)
        {
            // Queries the status of one CFDI, sending the total as current-culture text. Returns
            // one record with state, cancellability and cancellation status, or null when there is
            // no response.
            CFDIInvoiceOneConsultaSat.ConsultaSat ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(UUID))
                {
                    throw new Exception("No se ha recibido el UUID a consultar");
                }

                if (string.IsNullOrWhiteSpace(RFCEmisor))
                {
                    throw new Exception("No se ha recibido el RFC del emisor");
                }

                if (string.IsNullOrWhiteSpace(RFCReceptor))
                {
                    throw new Exception("No se ha recibido el RFC del receptor");
                }

                ws = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaConsultaCFDI resp = null;
                if (EnProduccion)
                {
                    resp = ws.ConsultaCFDI(User, Pass, UUID, RFCEmisor, RFCReceptor, Total.ToString());
                }
                else
                {
                    resp = ws.TestConsultaCFDI(User, Pass, UUID, RFCEmisor, RFCReceptor, Total.ToString());
                }
                if (resp != null)
                {
                    CfdiStatusInfo info = new CfdiStatusInfo()
                    {
                        PAC = "InvoiceOne",
                        Fecha = DateTime.Now,
                        UUID = UUID,
                        CodigoEstatus = resp.CodigoEstatus,
                        Estatus = resp.Estado,
                        EsCancelable = resp.EsCancelable,
                        EstatusCancelacion = resp.EstatusCancelacion
                    };
                    return info;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneConsultaCFDI: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public List<CfdiStatusInfo> InvoiceOneListaCFDIRelacionados(bool EnProduccion, string User, string Pass, string UUID, string RFCReceptor, byte[] pfxFile, string pfxPassword)
        {
            // Lists the CFDIs related to a UUID from the receiver side. Parents come first, tagged
            // "parent" in ExtraValue, then children tagged "child". All records share the
            // response's overall result as CodigoEstatus.
            CFDIInvoiceOneConsultaSat.ConsultaSat ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(UUID))
                {
                    throw new Exception("No se ha recibido el UUID a consultar");
                }

                if (string.IsNullOrWhiteSpace(RFCReceptor))
                {
                    throw new Exception("No se ha recibido el RFC del receptor.");
                }
                if (pfxFile == null || pfxFile.Length == 0)
                {
                    throw new Exception("No se ha recibido el archivo PFX (Certificado)");
                }
                if (string.IsNullOrWhiteSpace(pfxPassword))
                {
                    throw new Exception("No se ha recibido la contraseña del certificado.");
                }

                ws = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionados resp = null;
                if (EnProduccion)
                {
                    resp = ws.ListaCFDIRelacionados(User, Pass, UUID, RFCReceptor, Convert.ToBase64String(pfxFile), pfxPassword);
                }
                else
                {
                    resp = ws.TestListaCFDIRelacionados(User, Pass, UUID, RFCReceptor, Convert.ToBase64String(pfxFile), pfxPassword);
                }

                Hashtable listaUUIDsFiltrar = null;
                if (resp != null)
                {
                    listaUUIDsFiltrar = new Hashtable();
                    if (resp.UuidsRelacionadosPadres != null && resp.UuidsRelacionadosPadres.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosPadres)
                        {
                            listaUUIDsFiltrar.Add(uuid.UUID, string.Format("P;{0};{1}", uuid.RFCEmisor, uuid.RFCReceptor));
                        }
                    }
                    if (resp.UuidsRelacionadosHijos != null && resp.UuidsRelacionadosHijos.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosHijos)
                        {
                            listaUUIDsFiltrar.Add(uuid.UUID, string.Format("C;{0};{1}", uuid.RFCEmisor, uuid.RFCReceptor));
                        }
                    }
                }

                // The returned list is empty rather than null when the service gives no response.
                List<CfdiStatusInfo> lista = new List<CfdiStatusInfo>();
                if (resp != null)
                {
                    if (resp.UuidsRelacionadosPadres != null && resp.UuidsRelacionadosPadres.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosPadres)
                        {
                            CfdiStatusInfo info = new CfdiStatusInfo()
                            {
                                PAC = "InvoiceOne",
                                Fecha = DateTime.Now,
                                UUID = uuid.UUID,
                                RfcEmisor = uuid.RFCEmisor,
                                RfcReceptor = uuid.RFCReceptor,
                                CodigoEstatus = resp.Resultado,
                                ExtraValue = "parent"
                            };
                            lista.Add(info);
                        }
                    }

                    if (resp.UuidsRelacionadosHijos != null && resp.UuidsRelacionadosHijos.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosHijos)
                        {
                            CfdiStatusInfo info = new CfdiStatusInfo()
                            {
                                PAC = "InvoiceOne",
                                Fecha = DateTime.Now,
                                UUID = uuid.UUID,
                                RfcEmisor = uuid.RFCEmisor,
                                RfcReceptor = uuid.RFCReceptor,
                                CodigoEstatus = resp.Resultado,
                                ExtraValue = "child"
                            };
                            lista.Add(info);
                        }
                    }

                }

                return lista;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneListaCFDIRelacionados: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public List<CfdiStatusInfo> InvoiceOneListaCFDIRelacionadosEmitidos(bool EnProduccion, string User, string Pass, string UUID, string RFCEmisor, byte[] pfxFile, string pfxPassword)
        {
            // Same as the receiver-side listing, but queried by issuer RFC; the records carry the
            // same parent and child tags.
            CFDIInvoiceOneConsultaSat.ConsultaSat ws = null;
            try
            {
                if (string.IsNullOrWhiteSpace(UUID))
                {
                    throw new Exception("No se ha recibido el UUID a consultar");
                }

                if (string.IsNullOrWhiteSpace(RFCEmisor))
                {
                    throw new Exception("No se ha recibido el RFC del receptor.");
                }
                if (pfxFile == null || pfxFile.Length == 0)
                {
                    throw new Exception("No se ha recibido el archivo PFX (Certificado)");
                }
                if (string.IsNullOrWhiteSpace(pfxPassword))
                {
                    throw new Exception("No se ha recibido la contraseña del certificado.");
                }

                ws = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionados resp = null;
                if (EnProduccion)
                {
                    resp = ws.ListaCFDIRelacionadosEmisor(User, Pass, UUID, RFCEmisor, Convert.ToBase64String(pfxFile), pfxPassword);
                }
                else
                {
                    resp = ws.TestListaCFDIRelacionadosEmisor(User, Pass, UUID, RFCEmisor, Convert.ToBase64String(pfxFile), pfxPassword);
                }

                Hashtable listaUUIDsFiltrar = null;
                if (resp != null)
                {
                    listaUUIDsFiltrar = new Hashtable();
                    if (resp.UuidsRelacionadosPadres != null && resp.UuidsRelacionadosPadres.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosPadres)
                        {
                            listaUUIDsFiltrar.Add(uuid.UUID, string.Format("P;{0};{1}", uuid.RFCEmisor, uuid.RFCReceptor));
                        }
                    }
                    if (resp.UuidsRelacionadosHijos != null && resp.UuidsRelacionadosHijos.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosHijos)
                        {
                            listaUUIDsFiltrar.Add(uuid.UUID, string.Format("C;{0};{1}", uuid.RFCEmisor, uuid.RFCReceptor));
                        }
                    }
                }

                List<CfdiStatusInfo> lista = new List<CfdiStatusInfo>();
                if (resp != null)
                {
                    if (resp.UuidsRelacionadosPadres != null && resp.UuidsRelacionadosPadres.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosPadres)
                        {
                            CfdiStatusInfo info = new CfdiStatusInfo()
                            {
                                PAC = "InvoiceOne",
                                Fecha = DateTime.Now,
                                UUID = uuid.UUID,
                                RfcEmisor = uuid.RFCEmisor,
                                RfcReceptor = uuid.RFCReceptor,
                                CodigoEstatus = resp.Resultado,
                                ExtraValue = "parent"
                            };
                            lista.Add(info);
                        }
                    }

                    if (resp.UuidsRelacionadosHijos != null && resp.UuidsRelacionadosHijos.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuid in resp.UuidsRelacionadosHijos)
                        {
                            CfdiStatusInfo info = new CfdiStatusInfo()
                            {
                                PAC = "InvoiceOne",
                                Fecha = DateTime.Now,
                                UUID = uuid.UUID,
                                RfcEmisor = uuid.RFCEmisor,
                                RfcReceptor = uuid.RFCReceptor,
                                CodigoEstatus = resp.Resultado,
                                ExtraValue = "child"
                            };
                            lista.Add(info);
                        }
                    }
                }

                return lista;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InvoiceOneListaCFDIRelacionados: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public CfdiStatusInfo EdicomCancelaCFDI(bool EnProduccion, string User, string Pass, string RfcEmisor, string RfcReceptor, string UUID, double Total, byte[] PfxFile, string PfxPassword, string motivo, string folioSustitucion)
        {
            // Cancels one CFDI with reason and replacement folio; the last argument requests the
            // test environment when EnProduccion is false. The record copies UUID, issuer RFC and
            // status data from the response. The acknowledgement is base64-decoded as UTF-8.
            CFDIEdicom.CFDiService ws = null;
            try
            {
                if (string.IsNullOrEmpty(User))
                {
                    throw new Exception("Falta definir al usuario para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(Pass))
                {
                    throw new Exception("Falta definir la contraseña para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(RfcEmisor))
                {
                    throw new Exception("No se ha definido el RFC del emisor.");
                }
                if (string.IsNullOrEmpty(RfcReceptor))
                {
                    throw new Exception("No se ha definido el RFC del receptor.");
                }
                if (string.IsNullOrEmpty(UUID))
                {
                    throw new Exception("No se ha definido el UUID");
                }
                if (PfxFile == null || PfxFile.Length == 0)
                {
                    throw new Exception("No se encontr{o el certificado Pfx");
                }
                if (string.IsNullOrEmpty(PfxPassword))
                {
                    throw new Exception("No se encontró la contraseña del certificado Pfx");
                }

                ws = new CFDIEdicom.CFDiService();
                CFDIEdicom.CancelData resp = ws.cancelCFDiAsync(User, Pass, RfcEmisor, RfcReceptor, UUID, Total, PfxFile, PfxPassword, motivo, folioSustitucion, !EnProduccion);
                CfdiStatusInfo info = new CfdiStatusInfo();
                {
                    info.PAC = "Edicom";
                    info.Fecha = DateTime.Now;
                    info.UUID = resp.uuid;
                    info.RfcEmisor = resp.rfcE;
                    info.RfcReceptor = RfcReceptor;
                    info.CodigoEstatus = resp.cancelQueryData.statusCode;
                    info.Estatus = resp.cancelQueryData.status;
                    info.EsCancelable = resp.cancelQueryData.isCancelable;
                    info.EstatusCancelacion = resp.cancelQueryData.cancelStatus;
                };
                // A blank acknowledgement leaves AcuseXml empty instead of being decoded.
                if (!string.IsNullOrWhiteSpace(resp.ack))
                {
                    byte[] ack = Convert.FromBase64String(resp.ack);
                    UTF8Encoding enc = new UTF8Encoding();
                    info.AcuseXml = enc.GetString(ack);
                }
                else
                {
                    info.AcuseXml = string.Empty;
                }
                return info;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("EdicomCancelaCFDI: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public CfdiStatusInfo EdicomConsultaCFDI(bool EnProduccion, string User, string Password, string RfcEmisor, string RfcReceptor, string UUID, double Total)
        {
            // Queries CFDI status with the same validation and test flag. Identifiers in the
            // record come from the arguments and status values from the response.
            CFDIEdicom.CFDiService ws = null;
            try
            {
                if (string.IsNullOrEmpty(User))
                {
                    throw new Exception("Falta definir al usuario para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(Password))
                {
                    throw new Exception("Falta definir la contraseña para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(RfcEmisor))
                {
                    throw new Exception("No se ha definido el RFC del emisor.");
                }
                if (string.IsNullOrEmpty(RfcReceptor))
                {
                    throw new Exception("No se ha definido el RFC del receptor.");
                }
                if (string.IsNullOrEmpty(UUID))
                {
                    throw new Exception("No se ha definido el UUID");
                }

                ws = new CFDIEdicom.CFDiService();
                CFDIEdicom.CancelQueryData resp = ws.getCFDiStatus(User, Password, RfcEmisor, RfcReceptor, UUID, Total, !EnProduccion);
                CfdiStatusInfo info = new CfdiStatusInfo()
                {
                    PAC = "Edicom",
                    Fecha = DateTime.Now,
                    UUID = UUID,
                    RfcEmisor = RfcEmisor,
                    RfcReceptor = RfcReceptor,
                    CodigoEstatus = resp.statusCode,
                    Estatus = resp.status,
                    EsCancelable = resp.isCancelable,
                    EstatusCancelacion = resp.cancelStatus
                };
                return info;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("EdicomConsultaCFDI: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        public string EdicomAcuse(string User, string Password, string UUID)
        {
            // Fetches the acknowledgement for a single UUID and decodes it as UTF-8. A null or
            // empty result gives an empty string.
            CFDIEdicom.CFDiService ws = null;
            try
            {
                if (string.IsNullOrEmpty(User))
                {
                    throw new Exception("Falta definir al usuario para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(Password))
                {
                    throw new Exception("Falta definir la contraseña para la conexión con el PAC.");
                }
                if (string.IsNullOrEmpty(UUID))
                {
                    throw new Exception("No se ha definido el UUID");
                }

                ws = new CFDIEdicom.CFDiService();
                byte[] acuse = ws.getCfdiAck(User, Password, new string[] { UUID });
                if (acuse != null && acuse.Length > 0)
                {
                    return System.Text.Encoding.UTF8.GetString(acuse);
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("EdicomAcuse: {0}", ex.Message));
            }
            finally
            {
                if (ws != null)
                {
                    ws.Dispose();
                }
            }
        }

        /// <summary>
        /// Cancelación de CFDI v.3.3 con PAC Smarter
        /// </summary>
        public CfdiStatusInfo WsSmarterCancelacionCFDI(bool EnProduccion, string PacCredentUser, string PacCredentPassword, string RfcEmisor, string UUID, string Motivo, string B64Key, string B64Cert, string Password, string FolioSustitucion)
        {
            try
            {

                // Requests a token first and passes it into the cancellation request. The token
                // status is checked only after a non-null cancellation response; a null response
                // returns null. The response status goes into ExtraValue and its acknowledgement
                // into AcuseXml.
                PAC.WsSmarter.ProcesoSmarter wsSmarter = new PAC.WsSmarter.ProcesoSmarter();
                PAC.WsSmarter.Response.AuthResponse resToken = wsSmarter.GetToken(EnProduccion, PacCredentUser, PacCredentPassword);

                PAC.WsSmarter.Dto.CancelationRequest cr = new PAC.WsSmarter.Dto.CancelationRequest()
                {
                    ISproduction = EnProduccion,
                    Token = resToken.data.token,
                    B64Key = B64Key,
                    B64Cert = B64Cert,
                    Password = Password,
                    Motivo = Motivo,
                    UUID = UUID,
                    RfcEmisor = RfcEmisor,
                    FolioSustitucion = FolioSustitucion
                };

                PAC.WsSmarter.Response.CancelationResponse respuesta = wsSmarter.CancellatioByCSD(cr);
                if (respuesta != null)
                {
                    if (resToken.status != "success")
                    {
                        throw new Exception("No se logró realizar la cancelación: " + resToken.message);
                    }

                    CfdiStatusInfo _resultado = new CfdiStatusInfo()
                    {
                        PAC = "WsSmarter",
                        Fecha = DateTime.Now,
                        RfcEmisor = RfcEmisor,
                        UUID = UUID,
                        AcuseXml = respuesta.data.acuse,
                        ExtraValue = respuesta.status
                    };
                    return _resultado;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("WsSmarterCancelacionCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Consulta de CFDI Relacionados con PAC Smarter
        /// </summary>
        public List<CfdiStatusInfo> WsSmarterRelacionadosCFDI(bool EnProduccion, string PacCredentUser, string PacCredentPassword, string RfcEmisor, string UUID, string B64Key, string B64Cert, string Password)
        {
            try
            {

                // Gets a token, asks for the related CFDIs and returns one record per parent UUID
                // only. Each record carries the response's status code and message.
                PAC.WsSmarter.ProcesoSmarter wsSmarter = new PAC.WsSmarter.ProcesoSmarter();
                PAC.WsSmarter.Response.AuthResponse resToken = wsSmarter.GetToken(EnProduccion, PacCredentUser, PacCredentPassword);

                PAC.WsSmarter.Dto.RelationsRequest rr = new PAC.WsSmarter.Dto.RelationsRequest()
                {
                    ISproduction = EnProduccion,
                    Token = resToken.data.token,
                    UUID = UUID,
                    B64Key = B64Key,
                    B64Cert = B64Cert,
                    Password = Password,
                    RfcEmisor = RfcEmisor
                };

                PAC.WsSmarter.Response.RelationsResponse respuesta = wsSmarter.ConsultCFDIRelacionadosCSD(rr);

                List<CfdiStatusInfo> _resultado = new List<CfdiStatusInfo>();
                if (respuesta != null)
                {
                    foreach (var uuids in respuesta.data.uuidsRelacionadosPadres)
                    {
                        CfdiStatusInfo cfdi = new CfdiStatusInfo();
                        cfdi.PAC = "WsSmarter";
                        cfdi.Fecha = DateTime.Now;
                        cfdi.UUID = uuids.uuid.ToString();
                        cfdi.CodigoEstatus = respuesta.codStatus;
                        cfdi.ExtraValue = respuesta.message;
                        _resultado.Add(cfdi);
                    }
                }
                return _resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("WsSmarterRelacionadosCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Aceptar o Rechazar cancelación de CFDI v.3.3 por parte del receptor, con PAC Smarter
        /// </summary>
        public List<CfdiStatusInfo> WsSmarterAceptarRechazarCancelacionReceptor(bool EnProduccion, string PacCredentUser, string PacCredentPassword, string RfcReceptor, List<PAC.WsSmarter.Dto.AcceptRejectItem> UUIDs, string B64Key, string B64Cert, string Password)
        {
            try
            {

                // Gets a token and sends the accept or reject items. Each returned folio becomes a
                // record with its own answer in EstatusCancelacion.
                PAC.WsSmarter.ProcesoSmarter wsSmarter = new PAC.WsSmarter.ProcesoSmarter();
                PAC.WsSmarter.Response.AuthResponse resToken = wsSmarter.GetToken(EnProduccion, PacCredentUser, PacCredentPassword);

                PAC.WsSmarter.Dto.AcceptRejectRequest cr = new PAC.WsSmarter.Dto.AcceptRejectRequest()
                {
                    ISproduction = EnProduccion,
                    Token = resToken.data.token,
                    UUIDs = UUIDs,
                    B64Key = B64Key,
                    B64Cert = B64Cert,
                    Password = Password,
                    RfcReceptor = RfcReceptor
                };

                PAC.WsSmarter.Response.AcceptRejectResponse respuesta = wsSmarter.AcceptRejectCancellationReceptorCSD(cr);

                List<CfdiStatusInfo> _resultado = new List<CfdiStatusInfo>();
                if (respuesta != null)
                {
                    foreach (var uuids in respuesta.data.folios)
                    {
                        CfdiStatusInfo cfdi = new CfdiStatusInfo();
                        cfdi.PAC = "WsSmarter";
                        cfdi.Fecha = DateTime.Now;
                        cfdi.UUID = uuids.uuid.ToString();
                        cfdi.CodigoEstatus = respuesta.codStatus;
                        cfdi.EstatusCancelacion = uuids.respuesta;
                        _resultado.Add(cfdi);
                    }
                }
                return _resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("WsSmarterAceptarRechazarCancelacionReceptor:" + ex.Message);
            }
        }

        /// <summary>
        /// Consultar CFDI pendientes por aceptar o rechazar por parte del receptor con PAC Smarter
        /// </summary>
        public List<string> WsSmarterSolicitudesPendientes(bool EnProduccion, string PacCredentUser, string PacCredentPassword, string RfcReceptor)
        {
            try
            {

                // Gets a token and returns the pending UUID list from the response. Errors are
                // rethrown with the method name in front of the message.
                PAC.WsSmarter.ProcesoSmarter wsSmarter = new PAC.WsSmarter.ProcesoSmarter();
                PAC.WsSmarter.Response.AuthResponse resToken = wsSmarter.GetToken(EnProduccion, PacCredentUser, PacCredentPassword);

                PAC.WsSmarter.Dto.PendingsRequest cr = new PAC.WsSmarter.Dto.PendingsRequest()
                {
                    ISproduction = EnProduccion,
                    Token = resToken.data.token,
                    RfcReceptor = RfcReceptor
                };

                PAC.WsSmarter.Response.PendingsResponse respuesta = wsSmarter.ConsultPendingCancellation(cr);
                if (respuesta != null || respuesta.data.uuid != null || respuesta.data.uuid.Count > 0)
                {
                    return respuesta.data.uuid;
                }

            }
            catch (Exception ex)
            {
                throw new Exception("WsSmarterSolicitudesPendientes:" + ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Common result record for the cancellation and query methods. Each method fills only some
        /// properties. ExtraValue holds whatever extra value a method chose, such as a numeric
        /// code, a status string, a message, or "parent" and "child".
        /// </summary>
        public class CfdiStatusInfo
        {
            /// <summary>
            /// Set by most methods to the local time the record was built; one receiver-side
            /// routine uses the date returned by the service.
            /// </summary>
            public DateTime Fecha { get; set; }

            public string PAC { get; set; }

            public string RfcEmisor { get; set; }

            public string RfcReceptor { get; set; }

            public string UUID { get; set; }

            public string CodigoEstatus { get; set; }

            public string Estatus { get; set; }

            public string EsCancelable { get; set; }

            public string EstatusCancelacion { get; set; }

            public string AcuseXml { get; set; }

            /// <summary>
            /// Typed as object because callers store both numbers and strings; readers must check
            /// the type before using it.
            /// </summary>
            public object ExtraValue { get; set; }
        }
    }
}
