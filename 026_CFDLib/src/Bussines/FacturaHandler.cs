/*
 * Turns a ComprobanteEntity into the parts of a Mexican electronic invoice and wraps calls to
 * remote cancellation and status services. VerificaCaracteresEspeciales cleans text fields in
 * place. VerificarCamposMandatorios throws one exception that names every missing field.
 * GeneraCadena flattens the entity into a pipe-delimited original string, and GeneraArchivoXml
 * writes a CFD 2 XML document as UTF-8 bytes, which GetArchivoXmlEx or GrabarArchivoXml turn into
 * text or a file. GeneraCadena recomputes the federal and local tax totals and stores them on the
 * entity; GeneraArchivoXml reads those stored totals, so running GeneraCadena first keeps both
 * outputs in agreement. ValidateData checks a seal with a certificate's public key, the Get
 * methods read attributes from stamped XML, and the cancellation methods map service replies into
 * CfdiStatusInfo.
 */
using CFD;
using CFD2;
using Otherlib;
using Procnasa.Catalogos;
using System;
using System.Web;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using CFDLib.Entities;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Utilities;
using CFDLib.CFDI33;
using System.Text;
using Ionic.Zip;
using System.Text.RegularExpressions;
using CFDLib.CFDIEdicom;
using System.Data;
using System.Collections;
using System.Security.Cryptography;
using Cryptography.Abstracts;
using Cryptography.Components;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.Crypto.Parameters;
using System.Linq;


namespace CFDLib.Bussines
{
    /// <summary>
    /// The only instance state is _fields, which GeneraCadena and AddToList share. The other
    /// methods work only on their arguments and on objects they create themselves, so they can be
    /// called in any order on one instance. CfdiStatusInfo is nested here and is the common result
    /// type of the newer cancellation and query methods.
    /// </summary>
    public class FacturaHandler
    {
        /// <summary>
        /// Ordered list of the trimmed values that make up the original string, filled only through
        /// AddToList. GeneraCadena replaces it with a new list before it adds anything, so values
        /// from an earlier call never appear in a later string. Two overlapping GeneraCadena calls
        /// on the same instance would still replace and fill the same field, so each call needs its
        /// own instance or a turn of its own.
        /// </summary>
        private List<string> _fields;
        public FacturaHandler()
        {
            _fields = new List<string>();
        }
        /// <summary>
        /// Builds the original string by walking the comprobante in a fixed order and appending
        /// each value through AddToList. That call order is the layout of the string, so moving,
        /// adding or removing a call changes every seal computed over it. CantidadDecimales sets
        /// the decimals of most amounts, but some sections use a fixed N2 or N3. The method also
        /// writes the recomputed Impuestos totals and the ImpuestosLocales totals back into the
        /// entity, which GeneraArchivoXml later reads. Exceptions from any step are rethrown to the
        /// caller.
        /// </summary>
        public string GeneraCadena(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string result;
            try
            {
                // Standard numeric format with thousands grouping. With CantidadDecimales 2 the
                // format is "N2", so 1234.5 becomes "1,234.50" under a culture whose group
                // separator is a comma, and the Replace calls that follow turn it into "1234.50".
                // Formatted numbers always produce text, so amounts, zero included as "0.00", are
                // never dropped by AddToList the way empty text fields are.
                string Formato = string.Format("N{0}", CantidadDecimales);
                // A fresh list per call keeps the string built only from this comprobante.
                _fields = new List<string>();
                // Versions "2.0" and "3.0" share the first layout; "2.2", "3.2" and any other
                // value go to the else branch. Inside the first branch, "2.0" adds Serie, Folio
                // and the approval number and year, while "3.0" adds the exchange rate and the
                // currency instead.
                if (comprobante.Version == "2.0" || comprobante.Version == "3.0")
                {
                    AddToList(comprobante.Version);
                    if (comprobante.Version == "2.0")
                        AddToList(comprobante.Serie);
                    if (comprobante.Version == "2.0")
                        AddToList(comprobante.Folio.ToString());
                    AddToList(comprobante.FechaFormatted);
                    if (comprobante.Version == "2.0")
                        AddToList(comprobante.NoAprobacion.ToString());
                    if (comprobante.Version == "2.0")
                        AddToList(comprobante.AnoAprobacion.ToString());
                    AddToList(comprobante.TipoDeComprobante.ToString());
                    AddToList(comprobante.FormaDePago);
                    // Not guarded here, unlike in the else branch, but AddToList drops null and
                    // empty values, so the guarded and unguarded forms produce the same list. The
                    // same holds for every IsNullOrEmpty check that wraps an AddToList call
                    // further down.
                    AddToList(comprobante.CondicionesDePago);
                    AddToList(comprobante.SubTotal.ToString(Formato).Replace(",", ""));
                    AddToList(comprobante.Descuento.ToString(Formato).Replace(",", ""));
                    // HideExchangeRate suppresses only TipoCambio; for "3.0" the currency is still
                    // added on the next lines.
                    if (!configuracion.HideExchangeRate)
                    {
                        if (comprobante.Version == "3.0")
                            AddToList(comprobante.TipoCambio.ToString(Formato).Replace(",", ""));
                    }
                    if (comprobante.Version == "3.0")
                        AddToList(comprobante.Moneda.Trim());
                    AddToList(comprobante.Total.ToString(Formato).Replace(",", ""));
                }
                else
                {
                    // Layout for "2.2", "3.2" and any other version. In this branch the exchange
                    // rate and currency sit between Descuento and Total for "3.2", but after
                    // NumCtaPago for "2.2", so the two versions place the same values at different
                    // positions in the string.
                    AddToList(comprobante.Version);
                    if (comprobante.Version == "2.2")
                        AddToList(comprobante.Serie);
                    if (comprobante.Version == "2.2")
                        AddToList(comprobante.Folio.ToString());
                    AddToList(comprobante.FechaFormatted);
                    if (comprobante.Version == "2.2")
                        AddToList(comprobante.NoAprobacion.ToString());
                    if (comprobante.Version == "2.2")
                        AddToList(comprobante.AnoAprobacion.ToString());
                    AddToList(comprobante.TipoDeComprobante.ToString());
                    AddToList(comprobante.FormaDePago);
                    if (!string.IsNullOrEmpty(comprobante.CondicionesDePago))
                        AddToList(comprobante.CondicionesDePago);
                    AddToList(comprobante.SubTotal.ToString(Formato).Replace(",", ""));
                    AddToList(comprobante.Descuento.ToString(Formato).Replace(",", ""));
                    // For "3.2" the exchange rate is added even when it is zero, which gives
                    // "0.00" with N2. The "2.2" block further down adds it only when it is greater
                    // than zero.
                    if (comprobante.Version == "3.2")
                    {
                        if (!configuracion.HideExchangeRate)
                        {
                            // When a payroll 1.2 complement is present the exchange rate is the
                            // literal "1" rather than the formatted TipoCambio. For example,
                            // TipoCambio 18.5 with N2 gives "18.50" on an ordinary invoice but "1"
                            // on a payroll one.
                            var tipoCambio = "1";
                            if (comprobante.Complemento == null || comprobante.Complemento.NominaEntity12 == null)
                                tipoCambio = comprobante.TipoCambio.ToString(Formato).Replace(",", "");
                            AddToList(tipoCambio);
                        }
                        AddToList(comprobante.Moneda.Trim());
                    }
                    AddToList(comprobante.Total.ToString(Formato).Replace(",", ""));
                    // MetodoDePago and LugarExpedicion follow Total for every version in this
                    // branch; NumCtaPago is added only when it has text.
                    AddToList(comprobante.MetodoDePago);
                    AddToList(comprobante.LugarExpedicion);
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                        AddToList(comprobante.NumCtaPago);
                    // Here the "2.2" exchange rate and currency follow NumCtaPago. A rate of 0 is
                    // left out entirely, so a "2.2" invoice without an exchange rate has the
                    // currency directly after the account number.
                    if (comprobante.Version == "2.2")
                    {
                        if (!configuracion.HideExchangeRate)
                        {
                            if (comprobante.TipoCambio > 0)
                                AddToList(comprobante.TipoCambio.ToString(Formato).Replace(",", ""));
                        }
                        AddToList(comprobante.Moneda.Trim());
                    }
                    // The original-folio data is added in the order folio, serie, date, amount,
                    // each only when set.
                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                        AddToList(comprobante.FolioFiscalOrig);
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                        AddToList(comprobante.SerieFolioFiscalOrig);
                    // A default DateTime, year 1, falls below the cutoff and is skipped. A real
                    // date is written in the "yyyy-MM-ddTHH:mm:ss" form from FormatDateISO8601.
                    if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1))
                        AddToList(FormatDateISO8601(comprobante.FechaFolioFiscalOrig));

                    if (comprobante.MontoFolioFiscalOrig > 0)
                        AddToList(comprobante.MontoFolioFiscalOrig.ToString(Formato).Replace(",", ""));
                }
                // The issuer section runs in this order: RFC, name, fiscal address, issue address,
                // and the tax regime for "2.2" and "3.2".
                AddToList(comprobante.Emisor.RFC);
                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                    AddToList(comprobante.Emisor.Nombre);
                // A null DomicilioFiscal skips the whole address. Calle, Municipio, Estado, Pais
                // and CodigoPostal are added without a guard, but empty values are still dropped
                // by AddToList.
                if (comprobante.Emisor.DomicilioFiscal != null)
                {
                    AddToList(comprobante.Emisor.DomicilioFiscal.Calle);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                        AddToList(comprobante.Emisor.DomicilioFiscal.NoExterior);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                        AddToList(comprobante.Emisor.DomicilioFiscal.NoInterior);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                        AddToList(comprobante.Emisor.DomicilioFiscal.Colonia);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                        AddToList(comprobante.Emisor.DomicilioFiscal.Localidad);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                        AddToList(comprobante.Emisor.DomicilioFiscal.Referencia);
                    AddToList(comprobante.Emisor.DomicilioFiscal.Municipio);
                    AddToList(comprobante.Emisor.DomicilioFiscal.Estado);
                    AddToList(comprobante.Emisor.DomicilioFiscal.Pais);
                    AddToList(comprobante.Emisor.DomicilioFiscal.CodigoPostal);
                }
                // The issue address follows the same rule: every part is optional and is left out
                // when empty.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                        AddToList(comprobante.Emisor.ExpedidoEn.Calle);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                        AddToList(comprobante.Emisor.ExpedidoEn.NoExterior);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                        AddToList(comprobante.Emisor.ExpedidoEn.NoInterior);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                        AddToList(comprobante.Emisor.ExpedidoEn.Colonia);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                        AddToList(comprobante.Emisor.ExpedidoEn.Localidad);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                        AddToList(comprobante.Emisor.ExpedidoEn.Referencia);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                        AddToList(comprobante.Emisor.ExpedidoEn.Municipio);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                        AddToList(comprobante.Emisor.ExpedidoEn.Estado);
                    AddToList(comprobante.Emisor.ExpedidoEn.Pais);
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                        AddToList(comprobante.Emisor.ExpedidoEn.CodigoPostal);
                }
                // The tax regime is part of the string only in versions "2.2" and "3.2", matching
                // the RegimenFiscal check in VerificarCamposMandatorios.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                    AddToList(comprobante.Emisor.RegimenFiscal);
                // The receiver's RFC and name come first, then the address parts when a Domicilio
                // is present.
                AddToList(comprobante.Receptor.RFC);
                AddToList(comprobante.Receptor.Nombre);
                if (comprobante.Receptor.Domicilio != null)
                {
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                        AddToList(comprobante.Receptor.Domicilio.Calle);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                        AddToList(comprobante.Receptor.Domicilio.NoExterior);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                        AddToList(comprobante.Receptor.Domicilio.NoInterior);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                        AddToList(comprobante.Receptor.Domicilio.Colonia);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                        AddToList(comprobante.Receptor.Domicilio.Localidad);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                        AddToList(comprobante.Receptor.Domicilio.Referencia);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                        AddToList(comprobante.Receptor.Domicilio.Municipio);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                        AddToList(comprobante.Receptor.Domicilio.Estado);
                    AddToList(comprobante.Receptor.Domicilio.Pais);
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                        AddToList(comprobante.Receptor.Domicilio.CodigoPostal);
                }
                // Each concept adds quantity, unit, optional identifier, description, unit value
                // and amount, then its customs and property entries, then the complement data
                // handled inside this loop. Concepts are read in list order, so reordering the
                // list changes the string.
                foreach (ConceptoEntity concepto in comprobante.Conceptos)
                {
                    //Si es para timbrar una nómina entonces no puede colocar en ese campo
                    //el total de lo pagado, sino el numero 1.
                    var CampoString = (comprobante.Complemento == null || comprobante.Complemento.NominaEntity12 == null) ? concepto.Cantidad.ToString(Formato).Replace(",", "") : "1";
                    // For example, Cantidad 3 with N2 gives "3.00" on an ordinary invoice and "1"
                    // on a payroll 1.2 invoice.
                    AddToList(CampoString);
                    AddToList(concepto.Unidad);
                    if (!string.IsNullOrEmpty(concepto.NoIdentificacion))
                        AddToList(concepto.NoIdentificacion);
                    AddToList(concepto.Descripcion);
                    AddToList(concepto.ValorUnitario.ToString(Formato).Replace(",", ""));
                    // When a foreign-trade complement is present, the amount uses a fixed N2
                    // whatever CantidadDecimales says. With CantidadDecimales 4, Importe 10.5
                    // gives "10.50" instead of "10.5000".
                    AddToList(concepto.Importe.ToString((comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null) ? "N2" : Formato).Replace(",", ""));
                    // Each customs entry adds three values, number, date and customs office, and
                    // the date string is used as stored.
                    if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduaneraEntity ia in concepto.InformacionAduanera)
                        {
                            AddToList(ia.Numero);
                            AddToList(ia.Fecha);
                            AddToList(ia.Aduana);
                        }
                    }
                    if (concepto.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity predial in concepto.CuentaPredial)
                        {
                            AddToList(predial.CuentaPredial);
                        }
                    }

                    //Venta de Vehiculos
                    if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                    {
                        // This block sits inside the concept loop but reads the comprobante-level
                        // VentaVehiculos, so its values are added once after each concept; with
                        // two concepts they appear twice.
                        Entities.Complementos.VentaVehiculosEntity vv = comprobante.Complemento.VentaVehiculos;
                        if (!string.IsNullOrEmpty(vv.Version))
                            AddToList(vv.Version);
                        if (!string.IsNullOrEmpty(vv.ClaveVehicular))
                            AddToList(vv.ClaveVehicular);
                        if (!string.IsNullOrEmpty(vv.NIV))
                            AddToList(vv.NIV);
                        // A customs number is what brings in the customs date, as yyyy-MM-dd, and
                        // the office. Without a number, neither of them is added.
                        if (!string.IsNullOrEmpty(vv.AduanaNumero))
                        {
                            if (!string.IsNullOrEmpty(vv.AduanaNumero))
                                AddToList(vv.AduanaNumero);
                            AddToList(vv.AduanaFecha.ToString("yyyy-MM-dd"));
                            if (!string.IsNullOrEmpty(vv.Aduana))
                                AddToList(vv.Aduana);
                        }
                    }

                    //Agregar la estructura de ConceptoPorCuentaDeTercero
                    if (concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null)
                    {

                        // The third-party complement of this concept adds, in order: version, RFC,
                        // name, fiscal address, customs data, the customs data of its parts, the
                        // property account, then its retentions and transfers.
                        Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros pt = concepto.ComplementoConcepto.PorCuentadeTerceros;

                        if (!string.IsNullOrEmpty(pt.Version))
                            AddToList(pt.Version);
                        if (!string.IsNullOrEmpty(pt.RFC))
                            AddToList(pt.RFC);
                        if (!string.IsNullOrEmpty(pt.Nombre))
                            AddToList(pt.Nombre);

                        //INFORMACION FISCAL TERCERO
                        if (pt.InformacionFiscalTercero != null)
                        {
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Calle))
                                AddToList(pt.InformacionFiscalTercero.Calle);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.NoExterior))
                                AddToList(pt.InformacionFiscalTercero.NoExterior);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.NoInterior))
                                AddToList(pt.InformacionFiscalTercero.NoInterior);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Colonia))
                                AddToList(pt.InformacionFiscalTercero.Colonia);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Localidad))
                                AddToList(pt.InformacionFiscalTercero.Localidad);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Referencia))
                                AddToList(pt.InformacionFiscalTercero.Referencia);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Municipio))
                                AddToList(pt.InformacionFiscalTercero.Municipio);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Estado))
                                AddToList(pt.InformacionFiscalTercero.Estado);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.Pais))
                                AddToList(pt.InformacionFiscalTercero.Pais);
                            if (!string.IsNullOrEmpty(pt.InformacionFiscalTercero.CodigoPostal))
                                AddToList(pt.InformacionFiscalTercero.CodigoPostal);
                        }

                        //INFORMACIÓN ADUANERA
                        if (pt.InformacionAduanera != null)
                        {
                            if (!string.IsNullOrEmpty(pt.InformacionAduanera.Numero))
                                AddToList(pt.InformacionAduanera.Numero);
                            // A Fecha left at DateTime.MinValue counts as unset and is skipped.
                            if (pt.InformacionAduanera.Fecha != DateTime.MinValue)
                                AddToList(pt.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                            if (!string.IsNullOrEmpty(pt.InformacionAduanera.Aduana))
                                AddToList(pt.InformacionAduanera.Aduana);
                        }

                        //PARTES
                        if (pt.Parte != null && pt.Parte.Count > 0)
                        {
                            // Only the InformacionAduanera entries of each Parte are read here, in
                            // list order.
                            foreach (Entities.Complementos.PagoTerceros.CLS_Parte Parte in pt.Parte)
                            {
                                //INFORMACIÓN ADUANERA
                                if (Parte.InformacionAduanera != null && Parte.InformacionAduanera.Count > 0)
                                {
                                    foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera InformacionAduanera in Parte.InformacionAduanera)
                                    {
                                        if (!string.IsNullOrEmpty(InformacionAduanera.Numero))
                                            AddToList(InformacionAduanera.Numero);
                                        if (InformacionAduanera.Fecha != DateTime.MinValue)
                                            AddToList(InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                        if (!string.IsNullOrEmpty(InformacionAduanera.Aduana))
                                            AddToList(InformacionAduanera.Aduana);
                                    }
                                }
                            }
                        }

                        //CUENTA PREDIAL
                        if (pt.CuentaPredial != null)
                        {
                            // Only the account number of the property account is added.
                            if (!string.IsNullOrEmpty(pt.CuentaPredial.Numero))
                                AddToList(pt.CuentaPredial.Numero);
                        }

                        //Descomposicion de concepto y su tasa de IVA
                        if (pt.Impuestos != null)
                        {
                            //RETENCIONES
                            if (pt.Impuestos.Retenciones != null)
                            {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Retencion Rtn in pt.Impuestos.Retenciones)
                                {
                                    // Enum.GetName returns null for a value that the enumeration
                                    // does not define, and AddToList then drops it, so only the
                                    // formatted amount of such a retention appears.
                                    AddToList(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), Rtn.Impuesto));
                                    AddToList(Rtn.Importe.ToString(Formato).Replace(",", ""));
                                }
                            }

                            //TRASLADOS
                            if (pt.Impuestos.Traslados != null)
                            {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Traslado Trs in pt.Impuestos.Traslados)
                                {
                                    if (!string.IsNullOrEmpty(Trs.Impuesto))
                                        AddToList(Trs.Impuesto);

                                    // A rate or amount of zero is left out, so a zero-rate
                                    // transfer adds only its tax name.
                                    if (Trs.Tasa > 0)
                                        AddToList(Trs.Tasa.ToString(Formato).Replace(",", ""));

                                    if (Trs.Importe > 0)
                                        AddToList(Trs.Importe.ToString(Formato).Replace(",", ""));
                                }
                            }
                        }
                    }
                }
                // The running sum becomes TotalImpuestosRetenidos, which replaces any value the
                // caller set.
                double ImpRetenido = 0;
                if (comprobante.Impuestos != null)
                {
                    // When Impuestos is set, Retenciones must be a list; a null list makes the
                    // foreach throw. Each retention adds its tax text and its formatted amount.
                    foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                    {
                        AddToList(retencion.Impuesto.ToString());
                        AddToList(retencion.Importe.ToString(Formato).Replace(",", ""));
                        ImpRetenido += retencion.Importe;
                    }
                    // The total is summed in double and only rounded when it is formatted. For
                    // example, retentions of 100.00 and 50.25 add "100.00" and "50.25" and then
                    // the total "150.25".
                    comprobante.Impuestos.TotalImpuestosRetenidos = ImpRetenido;
                    // After the line above HasValue is true, so the test reduces to Count > 0.
                    // With no retentions the stored total is 0, but it is not added to the string.
                    if (comprobante.Impuestos.TotalImpuestosRetenidos.HasValue && comprobante.Impuestos.Retenciones.Count > 0)
                        AddToList(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(Formato).Replace(",", ""));
                }
                // Same pattern for transfers: each one adds tax, rate and amount, and the summed
                // total follows them.
                double ImpTrasladado = 0;
                if (comprobante.Impuestos != null)
                {
                    foreach (TrasladoEntity traslado in comprobante.Impuestos.Traslados)
                    {
                        AddToList(traslado.Impuesto.ToString());
                        AddToList(traslado.Tasa.ToString(Formato).Replace(",", ""));
                        AddToList(traslado.Importe.ToString(Formato).Replace(",", ""));
                        // The summed value can carry binary noise, for example 0.1 + 0.2 gives
                        // 0.30000000000000004, and N2 rounds it to "0.30".
                        ImpTrasladado += traslado.Importe;
                    }
                    // This replaces any caller-set TotalImpuestosTrasladados. GeneraArchivoXml
                    // writes this stored value, so the XML total matches the one in the string
                    // only when this method has run first.
                    comprobante.Impuestos.TotalImpuestosTrasladados = ImpTrasladado;
                    if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue && comprobante.Impuestos.Traslados.Count > 0)
                        AddToList(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(Formato).Replace(",", ""));
                }
                // Both local totals are recomputed from entries that have a tax name and an amount
                // above zero, and are stored on the entity before anything is added.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = 0;
                    if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                    {
                        foreach (RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                        {
                            // For example, entries of 10 and 0 give TotaldeRetenciones 10; the
                            // zero entry is ignored here and is also left out of the list below.
                            if (!string.IsNullOrEmpty(retencion.ImpLocRetenido) && retencion.Importe > 0)
                                comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones += retencion.Importe;
                        }
                    }
                    comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = 0;
                    if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                    {
                        foreach (TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                        {
                            if (!string.IsNullOrEmpty(traslado.ImpLocTrasladado) && traslado.Importe > 0)
                                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados += traslado.Importe;
                        }
                    }
                    // Both totals were just set to 0, so neither is null and this block runs
                    // whenever ImpuestosLocales is present.
                    if ((comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null) || (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null))
                    {
                        AddToList(comprobante.Complemento.ImpuestosLocales.Version);
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", ""));
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            AddToList(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", ""));
                        // The entries use the same name and positive-amount filter as the sums
                        // above, so the listed entries add up to the listed totals.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            foreach (RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                if (!string.IsNullOrEmpty(retencion.ImpLocRetenido) && retencion.Importe > 0)
                                {
                                    AddToList(retencion.ImpLocRetenido);
                                    AddToList(retencion.TasadeRetencion.ToString("N2").Replace(",", ""));
                                    AddToList(retencion.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                if (!string.IsNullOrEmpty(traslado.ImpLocTrasladado) && traslado.Importe > 0)
                                {
                                    AddToList(traslado.ImpLocTrasladado);
                                    AddToList(traslado.TasadeTraslado.ToString("N2").Replace(",", ""));
                                    AddToList(traslado.Importe.ToString("N2").Replace(",", ""));
                                }
                            }
                        }
                    }
                }

                // The retail complement is added only when its total amount is not zero. Its
                // reference date is always added, as yyyy-MM-dd, once the block runs.
                if (comprobante.ComplementoDetallista != null)
                {
                    if (comprobante.ComplementoDetallista.amountTotalAmount != 0 && comprobante.ComplementoDetallista.amountTotalAmount != 0)
                    {
                        ComplementoDetallistaEntity d = comprobante.ComplementoDetallista;
                        if (!string.IsNullOrEmpty(d.documentStructureVersion))
                            AddToList(d.documentStructureVersion);
                        if (!string.IsNullOrEmpty(d.referenceIdentification))
                            AddToList(d.referenceIdentification);
                        this.AddToList(d.referenceDate.ToString("yyyy-MM-dd"));
                        if (!string.IsNullOrEmpty(d.glnBuyer))
                            AddToList(d.glnBuyer);
                        if (!string.IsNullOrEmpty(d.glnOfSeller))
                            AddToList(d.glnOfSeller);
                        if (!string.IsNullOrEmpty(d.alternatePartyIdentification))
                            AddToList(d.alternatePartyIdentification);
                        AddToList(d.amountTotalAmount.ToString(Formato).Replace(",", ""));
                        if (!string.IsNullOrEmpty(d.specialServicesTypeOfTotalAllowanceCharge))
                            AddToList(d.specialServicesTypeOfTotalAllowanceCharge);
                        // The allowance or charge amount is added even when it is zero, as "0.00"
                        // with N2.
                        AddToList(d.amountOfTotalAllowanceCharge.ToString(Formato).Replace(",", ""));
                    }
                }
                // Payroll 1.1 data: identifiers, the three dates as yyyy-MM-dd, days paid, job
                // data and salaries, then perceptions, deductions, disabilities and overtime.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
                {
                    NominaEntity n = comprobante.Complemento.NominaEntity;
                    if (!string.IsNullOrEmpty(n.Version))
                        AddToList(n.Version);
                    if (!string.IsNullOrEmpty(n.RegistroPatronal))
                        AddToList(n.RegistroPatronal);
                    if (!string.IsNullOrEmpty(n.NumEmpleado))
                        AddToList(n.NumEmpleado);
                    if (!string.IsNullOrEmpty(n.Curp))
                        this.AddToList(n.Curp);
                    this.AddToList(n.TipoRegimen.ToString());
                    if (!string.IsNullOrEmpty(n.NumSeguridadSocial))
                        AddToList(n.NumSeguridadSocial);
                    this.AddToList(n.FechaPago.ToString("yyyy-MM-dd"));
                    this.AddToList(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                    this.AddToList(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                    // Days paid use the invoice's decimals here; 15 days with N2 become "15.00".
                    this.AddToList(n.NumDiasPagados.ToString(Formato).Replace(",", ""));
                    if (!string.IsNullOrEmpty(n.Departamento))
                        this.AddToList(n.Departamento);
                    if (!string.IsNullOrEmpty(n.Clabe))
                        this.AddToList(n.Clabe.ToString());
                    if (!string.IsNullOrEmpty(n.Banco))
                        this.AddToList(n.Banco.ToString());
                    this.AddToList(n.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                    // Antiguedad uses its default ToString, with no fixed format.
                    this.AddToList(n.Antiguedad.ToString());
                    if (!string.IsNullOrEmpty(n.Puesto))
                        AddToList(n.Puesto);
                    if (!string.IsNullOrEmpty(n.TipoContrato))
                        AddToList(n.TipoContrato);
                    if (!string.IsNullOrEmpty(n.TipoJornada))
                        AddToList(n.TipoJornada);
                    if (!string.IsNullOrEmpty(n.PeriodicidadPago))
                        AddToList(n.PeriodicidadPago);
                    this.AddToList(n.SalarioBaseCotApoor.ToString(Formato).Replace(",", ""));
                    if (!string.IsNullOrEmpty(n.RiesgoPuesto))
                        AddToList(n.RiesgoPuesto.ToString());
                    this.AddToList(n.SalarioDiarioIntegrado.ToString(Formato).Replace(",", ""));

                    // Totals come first, then each perception. PersepcionEntity must be a list
                    // whenever PercepcionesEntity is set, because Count is read before the loop.
                    if (n.PercepcionesEntity != null && n.PercepcionesEntity.PersepcionEntity.Count > 0)
                    {
                        this.AddToList(n.PercepcionesEntity.TotalGravado.ToString(Formato).Replace(",", ""));
                        this.AddToList(n.PercepcionesEntity.TotalExento.ToString(Formato).Replace(",", ""));
                        foreach (PercepcionEntity p in n.PercepcionesEntity.PersepcionEntity)
                        {
                            if (!string.IsNullOrEmpty(p.TipoPercepcion))
                                AddToList(p.TipoPercepcion);
                            if (!string.IsNullOrEmpty(p.Clave))
                                AddToList(p.Clave);
                            if (!string.IsNullOrEmpty(p.Concepto))
                                AddToList(p.Concepto);
                            this.AddToList(p.ImporteGravado.ToString(Formato).Replace(",", ""));
                            this.AddToList(p.ImporteExento.ToString(Formato).Replace(",", ""));
                        }
                    }

                    // Deductions use the same shape: taxed and exempt totals, then type, key,
                    // concept and the two amounts of each deduction.
                    if (n.DeduccionesEntity != null && n.DeduccionesEntity.DeduccionEntity.Count > 0)
                    {
                        this.AddToList(n.DeduccionesEntity.TotalGravado.ToString(Formato).Replace(",", ""));
                        this.AddToList(n.DeduccionesEntity.TotalExento.ToString(Formato).Replace(",", ""));
                        foreach (DeduccionEntity d in n.DeduccionesEntity.DeduccionEntity)
                        {
                            AddToList(d.TipoDeduccion.ToString());
                            if (!string.IsNullOrEmpty(d.Clave))
                                AddToList(d.Clave);
                            if (!string.IsNullOrEmpty(d.Concepto))
                                AddToList(d.Concepto);
                            this.AddToList(d.ImporteGravado.ToString(Formato).Replace(",", ""));
                            this.AddToList(d.ImporteExento.ToString(Formato).Replace(",", ""));
                        }
                    }

                    // Each disability adds days, type and discount, with the days formatted like
                    // an amount.
                    if (n.IncapacidadEntity != null && n.IncapacidadEntity.Count > 0)
                    {
                        foreach (IncapacidadEntity d in n.IncapacidadEntity)
                        {
                            this.AddToList(d.DiasIncapacidad.ToString(Formato).Replace(",", ""));
                            AddToList(d.TipoIncapacidad.ToString());
                            this.AddToList(d.Descuento.ToString(Formato).Replace(",", ""));
                        }
                    }

                    // Each overtime entry adds days, optional type, hours and the amount paid;
                    // days and hours use default ToString.
                    if (n.HorasExtraEntity != null && n.HorasExtraEntity.Count > 0)
                    {
                        foreach (HoraExtraEntity h in n.HorasExtraEntity)
                        {
                            this.AddToList(h.Dias.ToString());
                            if (!string.IsNullOrEmpty(h.TipoHoras))
                                AddToList(h.TipoHoras);
                            AddToList(h.HorasExtra.ToString());
                            AddToList(h.ImportePagado.ToString(Formato).Replace(",", ""));
                        }
                    }
                }

                // Each payroll 1.2 complement in the list is added in full, in list order, before
                // the next one starts.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                    foreach (Entities.Complementos.Nomina12.NominaEntity n1 in comprobante.Complemento.NominaEntity12)
                    {
                        Entities.Complementos.Nomina12.NominaEntity n = n1;
                        this.AddToList(n.Version);
                        this.AddToList(n.TipoNomina);
                        this.AddToList(n.FechaPago.ToString("yyyy-MM-dd"));
                        this.AddToList(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                        this.AddToList(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                        // Days paid always use three decimals, whatever CantidadDecimales says: 15
                        // becomes "15.000" and 7.5 becomes "7.500".
                        this.AddToList(n.NumDiasPagados.ToString("N3").Replace(",", ""));
                        // Each of the three totals is added only when it is not zero, so a payroll
                        // without deductions has no deduction total in the string.
                        if (n.TotalPercepciones != 0)
                            this.AddToList(n.TotalPercepciones.ToString(Formato).Replace(",", ""));
                        if (n.TotalDeducciones != 0)
                            this.AddToList(n.TotalDeducciones.ToString(Formato).Replace(",", ""));
                        if (n.TotalOtrosPagos != 0)
                            this.AddToList(n.TotalOtrosPagos.ToString(Formato).Replace(",", ""));
                        if (!string.IsNullOrEmpty(n.Emisor.Curp))
                            AddToList(n.Emisor.Curp);
                        if (!string.IsNullOrEmpty(n.Emisor.RegistroPatronal))
                            AddToList(n.Emisor.RegistroPatronal);
                        if (!string.IsNullOrEmpty(n.Emisor.RfcPatronOrigen))
                            AddToList(n.Emisor.RfcPatronOrigen);
                        // When the entity block is present its own-resource amount is added, even
                        // at zero.
                        if (n.Emisor.EntidadSNCF != null)
                        {
                            if (!string.IsNullOrEmpty(n.Emisor.EntidadSNCF.OrigenRecurso))
                                AddToList(n.Emisor.EntidadSNCF.OrigenRecurso);
                            AddToList(n.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(Formato).Replace(",", ""));
                        }
                        // The employee's receiver data. The salary fields are added only when they
                        // are not zero, and each subcontracting entry adds an RFC and a
                        // percentage.
                        if (n.Receptor != null)
                        {
                            AddToList(n.Receptor.Curp);
                            if (!string.IsNullOrEmpty(n.Receptor.NumSeguridadSocial))
                                AddToList(n.Receptor.NumSeguridadSocial);
                            AddToList(n.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                            AddToList(n.Receptor.Antigüedad.ToString());
                            AddToList(n.Receptor.TipoContrato);
                            if (!string.IsNullOrEmpty(n.Receptor.Sindicalizado))
                                AddToList(n.Receptor.Sindicalizado.ToString());
                            AddToList(n.Receptor.TipoJornada);
                            AddToList(n.Receptor.TipoRegimen.ToString());
                            AddToList(n.Receptor.NumEmpleado);
                            if (!string.IsNullOrEmpty(n.Receptor.Departamento))
                                AddToList(n.Receptor.Departamento);
                            if (!string.IsNullOrEmpty(n.Receptor.Puesto))
                                AddToList(n.Receptor.Puesto);
                            if (!string.IsNullOrEmpty(n.Receptor.RiesgoPuesto))
                                AddToList(n.Receptor.RiesgoPuesto.ToString());
                            AddToList(n.Receptor.PeriodicidadPago);
                            if (!string.IsNullOrEmpty(n.Receptor.Banco))
                                AddToList(n.Receptor.Banco.ToString());
                            AddToList(n.Receptor.CuentaBancaria);
                            if (n.Receptor.SalarioBaseCotApor != 0)
                                this.AddToList(n.Receptor.SalarioBaseCotApor.ToString(Formato).Replace(",", ""));
                            if (n.Receptor.SalarioDiarioIntegrado != 0)
                                this.AddToList(n.Receptor.SalarioDiarioIntegrado.ToString(Formato).Replace(",", ""));
                            AddToList(n.Receptor.ClaveEntFed.ToString());
                            if (n.Receptor.SubContrataciones != null && n.Receptor.SubContrataciones.Count > 0)
                                foreach (Entities.Complementos.Nomina12.SubContratacionEntity s in n.Receptor.SubContrataciones)
                                {
                                    AddToList(s.RfcLabora.ToString());
                                    // PorcentajeTiempo uses the invoice format, so 50 with N2
                                    // becomes "50.00".
                                    AddToList(s.PorcentajeTiempo.ToString(Formato).Replace(",", ""));
                                }
                        }

                        // The three specific totals are added only when they are not zero, while
                        // the taxed and exempt totals are always added.
                        if (n.Percepciones != null)
                        {
                            if (n.Percepciones.TotalSueldos != 0)
                                this.AddToList(n.Percepciones.TotalSueldos.ToString(Formato).Replace(",", ""));
                            if (n.Percepciones.TotalSeparacionIndemnizacion != 0)
                                this.AddToList(n.Percepciones.TotalSeparacionIndemnizacion.ToString(Formato).Replace(",", ""));
                            if (n.Percepciones.TotalJubilacionPensionRetiro != 0)
                                this.AddToList(n.Percepciones.TotalJubilacionPensionRetiro.ToString(Formato).Replace(",", ""));
                            this.AddToList(n.Percepciones.TotalGravado.ToString(Formato).Replace(",", ""));
                            this.AddToList(n.Percepciones.TotalExento.ToString(Formato).Replace(",", ""));

                            // Each perception adds type, key, concept and the two amounts, then
                            // its stock-option values and overtime entries.
                            if (n.Percepciones.Percepciones != null && n.Percepciones.Percepciones.Count > 0)
                                foreach (Entities.Complementos.Nomina12.PercepcionEntity p in n.Percepciones.Percepciones)
                                {
                                    this.AddToList(p.TipoPercepcion);
                                    this.AddToList(p.Clave);
                                    this.AddToList(p.Concepto);
                                    this.AddToList(p.ImporteGravado.ToString(Formato).Replace(",", ""));
                                    this.AddToList(p.ImporteExento.ToString(Formato).Replace(",", ""));
                                    if (p.AccionesOTitulos != null)
                                    {
                                        this.AddToList(p.AccionesOTitulos.ValorMercado.ToString(Formato).Replace(",", ""));
                                        this.AddToList(p.AccionesOTitulos.PrecioAlOtorgarse.ToString(Formato).Replace(",", ""));
                                    }

                                    // Days and hours use default ToString with commas removed, and
                                    // the amount paid uses the invoice format.
                                    if (p.HorasExtra != null && p.HorasExtra.Count > 0)
                                        foreach (Entities.Complementos.Nomina12.HorasExtraEntity h in p.HorasExtra)
                                        {
                                            this.AddToList(h.Dias.ToString().Replace(",", ""));
                                            this.AddToList(h.TipoHoras.ToString());
                                            this.AddToList(h.HorasExtra.ToString().Replace(",", ""));
                                            this.AddToList(h.ImportePagado.ToString(Formato).Replace(",", ""));
                                        }
                                }

                            // When present, each of the five retirement amounts is added, zeros
                            // included.
                            if (n.Percepciones.JubilacionPensionRetiro != null)
                            {
                                this.AddToList(n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(Formato).Replace(",", ""));
                            }

                            // Years of service use default ToString, and the four amounts use the
                            // invoice format.
                            if (n.Percepciones.SeparacionIndemnizacion != null)
                            {
                                this.AddToList(n.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                this.AddToList(n.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(Formato).Replace(",", ""));
                                this.AddToList(n.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(Formato).Replace(",", ""));
                            }
                        }

                        // The two deduction totals are added only when they are not zero. Each
                        // deduction then adds type, key, concept and amount.
                        if (n.Deducciones != null)
                        {
                            if (n.Deducciones.TotalOtrasDeducciones != 0)
                                this.AddToList(n.Deducciones.TotalOtrasDeducciones.ToString(Formato).Replace(",", ""));
                            if (n.Deducciones.TotalImpuestosRetenidos != 0)
                                this.AddToList(n.Deducciones.TotalImpuestosRetenidos.ToString(Formato).Replace(",", ""));
                            if (n.Deducciones.Deducciones != null)
                                foreach (Entities.Complementos.Nomina12.DeduccionEntity d in n.Deducciones.Deducciones)
                                {
                                    this.AddToList(d.TipoDeduccion.ToString());
                                    this.AddToList(d.Clave);
                                    this.AddToList(d.Concepto);
                                    this.AddToList(d.Importe.ToString(Formato).Replace(",", ""));
                                }
                        }

                        // Each other payment adds type, key, concept and amount, then the subsidy
                        // caused and the balance-compensation values when they are present.
                        if (n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                            foreach (Entities.Complementos.Nomina12.OtroPagoEntity op in n.OtrosPagos)
                            {
                                this.AddToList(op.TipoOtroPago);
                                this.AddToList(op.Clave);
                                this.AddToList(op.Concepto);
                                this.AddToList(op.Importe.ToString(Formato).Replace(",", ""));
                                if (op.SubsidioAlEmpleo != null)
                                    this.AddToList(op.SubsidioAlEmpleo.SubsidioCausado.ToString(Formato).Replace(",", ""));
                                if (op.CompensacionSaldosAFavor != null)
                                {
                                    this.AddToList(op.CompensacionSaldosAFavor.SaldoAFavor.ToString(Formato).Replace(",", ""));
                                    this.AddToList(op.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                    this.AddToList(op.CompensacionSaldosAFavor.RemanenteSalFav.ToString(Formato).Replace(",", ""));
                                }
                            }

                        // Each disability adds days, type and monetary amount.
                        if (n.Incapacidades != null && n.Incapacidades.Count > 0)
                            foreach (Entities.Complementos.Nomina12.IncapacidadEntity i in n.Incapacidades)
                            {
                                this.AddToList(i.DiasIncapacidad.ToString().Replace(",", ""));
                                this.AddToList(i.TipoIncapacidad.ToString());
                                this.AddToList(i.ImporteMonetario.ToString(Formato).Replace(",", ""));
                            }

                    }

                // Notary complement: version, each property's address, operation data, notary
                // data, then seller and buyer data. Address and name parts are passed without
                // guards, and empty ones are dropped by AddToList.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    Entities.NotariosPublicosEntity.NotariosPublicosEntity np = comprobante.Complemento.NotariosPublicosEntity;
                    if (!string.IsNullOrEmpty(np.Version))
                        AddToList(np.Version);
                    if (np.DescInmuebles != null)
                    {
                        foreach (Entities.NotariosPublicosEntity.DescInmueble i in np.DescInmuebles)
                        {
                            AddToList(i.TipoInmueble);
                            AddToList(i.Calle);
                            AddToList(i.NoExterior);
                            AddToList(i.NoInterior);
                            AddToList(i.Colonia);
                            AddToList(i.Localidad);
                            AddToList(i.Referencia);
                            AddToList(i.Municipio);
                            AddToList(i.Estado);
                            AddToList(i.Pais);
                            AddToList(i.CodigoPostal);
                        }
                    }
                    // Convert.ToString turns the instrument number into text, the date is
                    // yyyy-MM-dd, and the three amounts use the invoice format.
                    if (np.DatosOeracion != null)
                    {
                        AddToList(Convert.ToString(np.DatosOeracion.NumInstrumentoNotarial));
                        AddToList(np.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                        AddToList(np.DatosOeracion.MontoOperacion.ToString(Formato).Replace(",", ""));
                        AddToList(np.DatosOeracion.Subtotal.ToString(Formato).Replace(",", ""));
                        AddToList(np.DatosOeracion.IVA.ToString(Formato).Replace(",", ""));
                    }
                    if (np.DatosNotario != null)
                    {
                        AddToList(np.DatosNotario.CURP);
                        AddToList(Convert.ToString(np.DatosNotario.NumNotaria));
                        AddToList(np.DatosNotario.EntidadFederativa);
                        AddToList(np.DatosNotario.Adscripcion);
                    }
                    // The co-ownership flag comes first, then the single seller and then the
                    // co-owned sellers, each co-owner followed by a Porcentaje in the invoice
                    // format.
                    if (np.DatosEnajenante != null)
                    {
                        AddToList(np.DatosEnajenante.CoproSocConyugalE);
                        if (np.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            AddToList(np.DatosEnajenante.DatosUnEnajenante.Nombre);
                            AddToList(np.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            AddToList(np.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            AddToList(np.DatosEnajenante.DatosUnEnajenante.RFC);
                            AddToList(np.DatosEnajenante.DatosUnEnajenante.CURP);
                        }
                        if (np.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach (Entities.NotariosPublicosEntity.DatosEnajenanteCopSC e in np.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                AddToList(e.Nombre);
                                AddToList(e.ApellidoPaterno);
                                AddToList(e.ApellidoMaterno);
                                AddToList(e.RFC);
                                AddToList(e.CURP);
                                AddToList(e.Porcentaje.ToString(Formato).Replace(",", ""));
                            }
                        }
                    }
                    // Buyers follow the same layout as sellers.
                    if (np.DatosAdquiriente != null)
                    {
                        AddToList(np.DatosAdquiriente.CoproSocConyugalE);
                        if (np.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            AddToList(np.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            AddToList(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            AddToList(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            AddToList(np.DatosAdquiriente.DatosUnAdquiriente.RFC);
                            AddToList(np.DatosAdquiriente.DatosUnAdquiriente.CURP);
                        }
                        if (np.DatosAdquiriente.DatosAdquirientesCopSC != null)
                        {
                            foreach (Entities.NotariosPublicosEntity.DatosAdquirientesCopSC e in np.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                AddToList(e.Nombre);
                                AddToList(e.ApellidoPaterno);
                                AddToList(e.ApellidoMaterno);
                                AddToList(e.RFC);
                                AddToList(e.CURP);
                                AddToList(e.Porcentaje.ToString(Formato).Replace(",", ""));
                            }
                        }
                    }
                }
                // Each partial-construction entry adds its version, permit number and property
                // address. The Inmueble of each entry is read without a null check, so it has to
                // be present.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                {
                    foreach (Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity sp in comprobante.Complemento.ServiciosParcialesContruccion)
                    {
                        if (!string.IsNullOrEmpty(sp.Version))
                            AddToList(sp.Version);
                        if (!string.IsNullOrEmpty(sp.NumPerLicoAut))
                            AddToList(sp.NumPerLicoAut);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Calle))
                            AddToList(sp.Inmueble.Calle);
                        if (!string.IsNullOrEmpty(sp.Inmueble.NoExterior))
                            AddToList(sp.Inmueble.NoExterior);
                        if (!string.IsNullOrEmpty(sp.Inmueble.NoInterior))
                            AddToList(sp.Inmueble.NoInterior);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Colonia))
                            AddToList(sp.Inmueble.Colonia);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Localidad))
                            AddToList(sp.Inmueble.Localidad);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Referencia))
                            AddToList(sp.Inmueble.Referencia);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Municipio))
                            AddToList(sp.Inmueble.Municipio);
                        if (!string.IsNullOrEmpty(sp.Inmueble.Estado))
                            AddToList(sp.Inmueble.Estado);
                        if (!string.IsNullOrEmpty(sp.Inmueble.CodigoPostal))
                            AddToList(sp.Inmueble.CodigoPostal);
                    }
                }
                // The used-vehicle complement adds the acquisition and sale amounts and the Valor
                // even when they are zero. The text fields are added only when set, and the
                // customs fields only when a customs number exists.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    Entities.Complementos.VehiculoUsadoEntity vu = comprobante.Complemento.VehiculoUsado;

                    if (!string.IsNullOrEmpty(vu.Version))
                        AddToList(vu.Version);

                    AddToList(vu.MontoAdquisicion.ToString(Formato).Replace(",", ""));
                    AddToList(vu.MontoEnajenacion.ToString(Formato).Replace(",", ""));

                    if (!string.IsNullOrEmpty(vu.ClaveVehicular))
                        AddToList(vu.ClaveVehicular);

                    if (!string.IsNullOrEmpty(vu.Marca))
                        AddToList(vu.Marca);

                    if (!string.IsNullOrEmpty(vu.Tipo))
                        AddToList(vu.Tipo);

                    if (!string.IsNullOrEmpty(vu.Modelo))
                        AddToList(vu.Modelo);

                    if (!string.IsNullOrEmpty(vu.NumeroMotor))
                        AddToList(vu.NumeroMotor);

                    if (!string.IsNullOrEmpty(vu.NumeroSerie))
                        AddToList(vu.NumeroSerie);

                    if (!string.IsNullOrEmpty(vu.NIV))
                        AddToList(vu.NIV);

                    AddToList(vu.Valor.ToString(Formato).Replace(",", ""));

                    if (!string.IsNullOrEmpty(vu.AduanaNumero))
                    {
                        if (!string.IsNullOrEmpty(vu.AduanaNumero))
                            AddToList(vu.AduanaNumero);

                        AddToList(vu.AduanaFecha.ToString("yyyy-MM-dd"));

                        if (!string.IsNullOrEmpty(vu.Aduana))
                            AddToList(vu.Aduana);
                    }
                }

                // Foreign-trade complement, one block per entry: header data, issuer and receiver
                // identifiers, recipient data, then goods and their specific descriptions.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                {
                    RegexOptions Opciones = RegexOptions.None;
                    // Matches two or more consecutive spaces; the Replace calls below turn each
                    // run into a single space after trimming. For example, "Calle  Uno   Sur "
                    // becomes "Calle Uno Sur".
                    Regex Reemplazo = new Regex("[ ]{2,}", Opciones);
                    foreach (Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity ce in comprobante.Complemento.ComercioExteriorConstruccion)
                    {
                        if (!string.IsNullOrEmpty(ce.Version))
                            AddToList(ce.Version);
                        if (!string.IsNullOrEmpty(ce.TipoOperacion))
                            this.AddToList(ce.TipoOperacion);
                        if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                            AddToList(ce.ClaveDePedimento);
                        // A nullable value is added through its ToString only when it has a value.
                        if (ce.CertificadoOrigen.HasValue)
                            this.AddToList(ce.CertificadoOrigen.ToString());
                        if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                            AddToList(ce.NumCertificadoOrigen);
                        if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                            this.AddToList(ce.NumeroExportadorConfiable);
                        if (!string.IsNullOrEmpty(ce.Incoterm))
                            AddToList(ce.Incoterm);
                        if (ce.Subdivision.HasValue)
                            AddToList(ce.Subdivision.ToString());
                        if (!string.IsNullOrEmpty(ce.Observaciones))
                            AddToList(ce.Observaciones);
                        // The USD exchange rate uses default ToString, so 18.5 stays "18.5", while
                        // TotalUSD uses a fixed N2 and 1000 becomes "1000.00". Either one is left
                        // out when it is zero.
                        if (ce.TipoCambioUSD != 0)
                            AddToList(ce.TipoCambioUSD.ToString());
                        if (ce.TotalUSD != 0)
                            AddToList(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());


                        if (!string.IsNullOrEmpty(ce.Emisor.Curp))
                            AddToList(ce.Emisor.Curp);
                        if (!string.IsNullOrEmpty(ce.Receptor.Curp))
                            AddToList(ce.Receptor.Curp);
                        if (!string.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                            AddToList(ce.Receptor.NumRegIdTrib);
                        if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                            AddToList(ce.Destinatario.NumRegIdTrib);
                        if (!string.IsNullOrEmpty(ce.Destinatario.Rfc))
                            AddToList(ce.Destinatario.Rfc);
                        if (!string.IsNullOrEmpty(ce.Destinatario.Curp))
                            AddToList(ce.Destinatario.Curp);
                        if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Nombre.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Calle))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Calle.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.NumeroExterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.NumeroInterior.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Colonia.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Localidad.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Referencia.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Municipio.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Estado))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Estado.Trim(), " "));
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Pais))
                            AddToList(Reemplazo.Replace(ce.Destinatario.Domicilio.Pais.Trim(), " "));
                        // The postal code is the one recipient field added without space
                        // collapsing.
                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.CodigoPostal))
                            AddToList(ce.Destinatario.Domicilio.CodigoPostal);


                        // Each good adds identifier, tariff code, customs quantity and unit, unit
                        // customs value, then the dollar value, which is always N2, and after that
                        // its specific descriptions.
                        foreach (Entities.ComercioExteriorConstruccion.CLS_Mercancia m in ce.Mercancias)
                        {
                            if (!string.IsNullOrEmpty(m.NoIdentificacion))
                                this.AddToList(m.NoIdentificacion);
                            if (!string.IsNullOrEmpty(m.FraccionArancelaria))
                                AddToList(m.FraccionArancelaria);
                            // The customs quantity uses default ToString and is left out when it
                            // is zero.
                            if (m.CantidadAduana != 0)
                                AddToList(m.CantidadAduana.ToString().Replace(",", "").Trim());
                            if (!string.IsNullOrEmpty(m.UnidadAduana))
                                AddToList(m.UnidadAduana);
                            if (m.ValorUnitarioAduana != 0)
                                AddToList(m.ValorUnitarioAduana.ToString());
                            AddToList(m.ValorDolares.ToString("N2").Replace(",", "").Trim());

                            foreach (Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica d in m.DescripcionesEspecificas)
                            {
                                if (!string.IsNullOrEmpty(d.Marca))
                                    AddToList(d.Marca);
                                if (!string.IsNullOrEmpty(d.Modelo))
                                    AddToList(d.Modelo);
                                if (!string.IsNullOrEmpty(d.SubModelo))
                                    AddToList(d.SubModelo);
                                if (!string.IsNullOrEmpty(d.NumeroSerie))
                                    AddToList(d.NumeroSerie);
                            }
                        }
                    }
                }
                // Electoral complement: header, then each entity with its key and scope and the
                // non-zero accounting ids under it.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    foreach (Entities.INEConstruccion.CLS_INEEntity ine in comprobante.Complemento.INEConstruccion)
                    {
                        if (!string.IsNullOrEmpty(ine.Version))
                            AddToList(ine.Version);
                        if (!string.IsNullOrEmpty(ine.TipoProceso))
                            AddToList(ine.TipoProceso);
                        if (!string.IsNullOrEmpty(ine.TipoComite))
                            AddToList(ine.TipoComite);
                        // An id of 0 counts as unset and is skipped.
                        if (ine.IdContabilidad != 0)
                            AddToList(ine.IdContabilidad.ToString());
                        foreach (Entities.INEConstruccion.CLS_Entidad e in ine.Entidad)
                        {
                            if (!string.IsNullOrEmpty(e.ClaveEntidad))
                                AddToList(e.ClaveEntidad);
                            if (!string.IsNullOrEmpty(e.Ambito))
                                AddToList(e.Ambito);
                            foreach (Entities.INEConstruccion.CLS_Contabilidad c in e.Contabilidad)
                            {
                                if (c.IdContabilidad != 0)
                                    AddToList(c.IdContabilidad.ToString());
                            }
                        }
                    }
                }
                // The block runs only when at least one payment exists. Every value here is
                // already a string and is added trimmed, exactly as stored, with no numeric
                // formatting.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        AddToList(comprobante.Complemento.RecepcionPagos.Version);
                    foreach (Entities.Complementos.RecepcionPagos.CLS_Pago p in comprobante.Complemento.RecepcionPagos.Pagos)
                    {
                        if (!string.IsNullOrEmpty(p.FechaPago))
                            AddToList(p.FechaPago);
                        if (!string.IsNullOrEmpty(p.FormaDePagoP))
                            AddToList(p.FormaDePagoP);
                        if (!string.IsNullOrEmpty(p.MonedaP))
                            AddToList(p.MonedaP);
                        if (!string.IsNullOrEmpty(p.TipoCambioP))
                            AddToList(p.TipoCambioP);
                        if (!string.IsNullOrEmpty(p.Monto))
                            AddToList(p.Monto);
                        if (!string.IsNullOrEmpty(p.NumOperacion))
                            AddToList(p.NumOperacion);
                        if (!string.IsNullOrEmpty(p.RfcEmisorCtaOrd))
                            AddToList(p.RfcEmisorCtaOrd);
                        if (!string.IsNullOrEmpty(p.NomBancoOrdExt))
                            AddToList(p.NomBancoOrdExt);
                        if (!string.IsNullOrEmpty(p.CtaOrdenante))
                            AddToList(p.CtaOrdenante);
                        if (!string.IsNullOrEmpty(p.RfcEmisorCtaBen))
                            AddToList(p.RfcEmisorCtaBen);
                        if (!string.IsNullOrEmpty(p.CtaBeneficiario))
                            AddToList(p.CtaBeneficiario);
                        if (!string.IsNullOrEmpty(p.TipoCadPago))
                            AddToList(p.TipoCadPago);
                        if (!string.IsNullOrEmpty(p.CertPago))
                            AddToList(p.CertPago);
                        if (!string.IsNullOrEmpty(p.CadPago))
                            AddToList(p.CadPago);
                        if (!string.IsNullOrEmpty(p.SelloPago))
                            AddToList(p.SelloPago);
                        // For each payment its related documents come first and its tax groups
                        // second, each in list order.
                        foreach (Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado d in p.Documentos)
                        {
                            if (!string.IsNullOrEmpty(d.IdDocumento))
                                AddToList(d.IdDocumento);
                            if (!string.IsNullOrEmpty(d.Serie))
                                AddToList(d.Serie);
                            if (!string.IsNullOrEmpty(d.Folio))
                                AddToList(d.Folio);
                            if (!string.IsNullOrEmpty(d.MonedaDR))
                                AddToList(d.MonedaDR);
                            if (!string.IsNullOrEmpty(d.TipoCambioDR))
                                AddToList(d.TipoCambioDR);
                            if (!string.IsNullOrEmpty(d.MetodoDePagoDR))
                                AddToList(d.MetodoDePagoDR);
                            if (!string.IsNullOrEmpty(d.NumParcialidad))
                                AddToList(d.NumParcialidad);
                            if (!string.IsNullOrEmpty(d.ImpSaldoAnt))
                                AddToList(d.ImpSaldoAnt);
                            if (!string.IsNullOrEmpty(d.ImpPagado))
                                AddToList(d.ImpPagado);
                            if (!string.IsNullOrEmpty(d.ImpSaldoInsoluto))
                                AddToList(d.ImpSaldoInsoluto);
                        }
                        // Each tax group adds its two totals, then its retentions, then its
                        // transfers.
                        foreach (Entities.Complementos.RecepcionPagos.CLS_Impuestos im in p.Impuestos)
                        {
                            if (!string.IsNullOrEmpty(im.TotalImpuestosRetenidos))
                                AddToList(im.TotalImpuestosRetenidos);
                            if (!string.IsNullOrEmpty(im.TotalImpuestosTrasladados))
                                AddToList(im.TotalImpuestosTrasladados);
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Retencion r in im.Retenciones)
                            {
                                if (!string.IsNullOrEmpty(r.Impuesto))
                                    AddToList(r.Impuesto);
                                if (!string.IsNullOrEmpty(r.Importe))
                                    AddToList(r.Importe);
                            }
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Traslado r in im.Traslados)
                            {
                                if (!string.IsNullOrEmpty(r.Impuesto))
                                    AddToList(r.Impuesto);
                                if (!string.IsNullOrEmpty(r.TipoFactor))
                                    AddToList(r.TipoFactor);
                                if (!string.IsNullOrEmpty(r.TasaOCuota))
                                    AddToList(r.TasaOCuota);
                                if (!string.IsNullOrEmpty(r.Importe))
                                    AddToList(r.Importe);
                            }
                        }
                    }
                }
                // The block runs only when at least one legend exists. Its version is trimmed and
                // added if it is not blank.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
                        AddToList(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                    foreach (Entities.Complementos.CLS_Leyenda c in comprobante.Complemento.LeyendasFiscales.Leyendas)
                    {
                        // A disposicionFiscal or norma that is null or blank is skipped;
                        // textoLeyenda is trimmed before both its test and its use.
                        if (c.disposicionFiscal != null && !string.IsNullOrEmpty(c.disposicionFiscal.Trim()))
                            AddToList(c.disposicionFiscal.Trim());
                        if (c.norma != null && !string.IsNullOrEmpty(c.norma.Trim()))
                            AddToList(c.norma.Trim());
                        if (!string.IsNullOrEmpty(c.textoLeyenda.Trim()))
                            AddToList(c.textoLeyenda.Trim());
                    }
                }
                // Values are joined by single pipes and wrapped in double pipes. Fields "3.2",
                // "ingreso" and "100.00" give "||3.2|ingreso|100.00||", and an empty list gives
                // "||||".
                result = string.Format("||{0}||", string.Join("|", _fields.ToArray()));
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return result;
        }
        /// <summary>
        /// Writes a CFD 2 XML document to memory and returns its bytes. Namespaces and schema
        /// locations depend on the version and on the local-tax and retail complements. Amounts use
        /// the same N format as GeneraCadena, and the tax totals come from the values stored on the
        /// entity. Exceptions are rethrown to the caller.
        /// </summary>
        public byte[] GeneraArchivoXml(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            XmlTextWriter writer;
            byte[] result;
            try
            {
                MemoryStream workStream;
                string Formato = string.Format("N{0}", CantidadDecimales);
                workStream = new MemoryStream();
                // The writer encodes as UTF-8 into a MemoryStream that is owned here and read back
                // at the end.
                writer = new XmlTextWriter(workStream, Encoding.UTF8);
                writer.WriteStartDocument();
                writer.Formatting = Formatting.Indented;
                writer.WriteStartElement("Comprobante");
                // The default namespace is the CFD 2 one. The implocal and detallista prefixes are
                // declared only when their complements exist, so the prefixed elements written
                // later resolve.
                writer.WriteStartAttribute("xmlns");
                writer.WriteString("http://www.sat.gob.mx/cfd/2");
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("xmlns:xsi");
                writer.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                writer.WriteEndAttribute();
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        writer.WriteStartAttribute("xmlns:implocal");
                        writer.WriteString("http://www.sat.gob.mx/implocal");
                        writer.WriteEndAttribute();
                    }
                }
                if (comprobante.ComplementoDetallista != null)
                {
                    writer.WriteStartAttribute("xmlns:detallista");
                    writer.WriteString("http://www.sat.gob.mx/detallista");
                    writer.WriteEndAttribute();
                }
                // Version "2.0" picks the first schema and any other version picks the second;
                // each complement then appends its own namespace and schema pair.
                var SchemaLocation = comprobante.Version == "2.0" ?
                            " http://www.sat.gob.mx/cfd/2 http://www.sat.gob.mx/sitio_internet/cfd/2/cfdv2.xsd"
                            : " http://www.sat.gob.mx/cfd/2 http://www.sat.gob.mx/sitio_internet/cfd/2/cfdv22.xsd";
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                        SchemaLocation = SchemaLocation + " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                }
                if (comprobante.ComplementoDetallista != null)
                    SchemaLocation = SchemaLocation + " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                // Every piece starts with a space, so Trim removes the leading one.
                writer.WriteStartAttribute("xsi:schemaLocation");
                writer.WriteString(SchemaLocation.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("version");
                writer.WriteString(comprobante.Version.Trim());
                writer.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    writer.WriteStartAttribute("serie");
                    writer.WriteString(comprobante.Serie.Trim());
                    writer.WriteEndAttribute();
                }
                // Folio is written even when it is 0, as "0".
                writer.WriteStartAttribute("folio");
                writer.WriteString(comprobante.Folio.ToString().Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("fecha");
                writer.WriteString(comprobante.FechaFormatted.Trim());
                writer.WriteEndAttribute();
                // Sello is copied as given and is not computed here, so the caller sets it before
                // this call.
                writer.WriteStartAttribute("sello");
                writer.WriteString(comprobante.Sello.Trim());
                writer.WriteEndAttribute();
                // Approval number and year are written for every version, even though GeneraCadena
                // includes them only for "2.0" and "2.2".
                writer.WriteStartAttribute("noAprobacion");
                writer.WriteString(comprobante.NoAprobacion.ToString().Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("anoAprobacion");
                writer.WriteString(comprobante.AnoAprobacion.ToString().Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("formaDePago");
                writer.WriteString(comprobante.FormaDePago.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("noCertificado");
                writer.WriteString(comprobante.NoCertificado.Trim());
                writer.WriteEndAttribute();
                // Certificado is skipped only when it equals the empty string.
                if (comprobante.Certificado != string.Empty)
                {
                    writer.WriteStartAttribute("certificado");
                    writer.WriteString(comprobante.Certificado.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.CondicionesDePago))
                {
                    writer.WriteStartAttribute("condicionesDePago");
                    writer.WriteString(comprobante.CondicionesDePago.Trim());
                    writer.WriteEndAttribute();
                }
                // Subtotal and discount are always written, a discount of 0 as "0.00" with N2.
                writer.WriteStartAttribute("subTotal");
                writer.WriteString(comprobante.SubTotal.ToString(Formato).Replace(",", "").Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("descuento");
                writer.WriteString(comprobante.Descuento.ToString(Formato).Replace(",", "").Trim());
                writer.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.MotivoDescuento))
                {
                    writer.WriteStartAttribute("motivoDescuento");
                    writer.WriteString(comprobante.MotivoDescuento.Trim());
                    writer.WriteEndAttribute();
                }
                writer.WriteStartAttribute("total");
                writer.WriteString(comprobante.Total.ToString(Formato).Replace(",", "").Trim());
                writer.WriteEndAttribute();
                // metodoDePago is required for "2.2" and "3.2"; for other versions it is written
                // only when it is not blank.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2" || !string.IsNullOrEmpty(comprobante.MetodoDePago.Trim()))
                {
                    writer.WriteStartAttribute("metodoDePago");
                    writer.WriteString(comprobante.MetodoDePago.Trim());
                    writer.WriteEndAttribute();
                }

                //Agregar tipo de comprobante
                writer.WriteStartAttribute("tipoDeComprobante");
                writer.WriteString(comprobante.TipoDeComprobante.ToString().Trim());
                writer.WriteEndAttribute();

                // Attributes added only in versions "2.2" and "3.2": original-folio data, account
                // number, place of issue, currency and exchange rate.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                {
                    if (comprobante.MontoFolioFiscalOrig > 0)
                    {
                        writer.WriteStartAttribute("MontoFolioFiscalOrig");
                        writer.WriteString(comprobante.MontoFolioFiscalOrig.ToString(Formato).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }
                    if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1))
                    {
                        writer.WriteStartAttribute("FechaFolioFiscalOrig");
                        writer.WriteString(FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                    {
                        writer.WriteStartAttribute("SerieFolioFiscalOrig");
                        writer.WriteString(comprobante.SerieFolioFiscalOrig.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                    {
                        writer.WriteStartAttribute("FolioFiscalOrig");
                        writer.WriteString(comprobante.FolioFiscalOrig.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                    {
                        writer.WriteStartAttribute("NumCtaPago");
                        writer.WriteString(comprobante.NumCtaPago.Trim());
                        writer.WriteEndAttribute();
                    }
                    // LugarExpedicion is written without Trim, unlike most attributes.
                    writer.WriteStartAttribute("LugarExpedicion");
                    writer.WriteString(comprobante.LugarExpedicion);
                    writer.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Moneda))
                    {
                        writer.WriteStartAttribute("Moneda");
                        writer.WriteString(comprobante.Moneda.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!configuracion.HideExchangeRate)
                    {
                        // The exchange-rate rule here matches the one in GeneraCadena: "1" for
                        // payroll, otherwise always written in 3.2 and written only when greater
                        // than 0 in other versions.
                        if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                        {
                            writer.WriteStartAttribute("TipoCambio");
                            writer.WriteString("1");
                            writer.WriteEndAttribute();
                        }
                        else if (comprobante.Version == "3.2" || comprobante.TipoCambio > 0)
                        {
                            writer.WriteStartAttribute("TipoCambio");
                            writer.WriteString(comprobante.TipoCambio.ToString(Formato).Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                        }
                    }

                }
                //WRITE TAG EMISOR
                writer.WriteStartElement("Emisor");
                // The Emisor element holds rfc, an optional nombre, a DomicilioFiscal element that
                // is always written, an optional ExpedidoEn, and RegimenFiscal for "2.2" and
                // "3.2".
                writer.WriteStartAttribute("rfc");
                writer.WriteString(comprobante.Emisor.RFC.Trim());
                writer.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    writer.WriteStartAttribute("nombre");
                    writer.WriteString(comprobante.Emisor.Nombre.Trim());
                    writer.WriteEndAttribute();
                }
                //WRITE DOMICILIO FISCAL EMISOR
                writer.WriteStartElement("DomicilioFiscal");
                // DomicilioFiscal is dereferenced without a check, so it must be present. Calle,
                // municipio, estado, pais and codigoPostal are written even when empty.
                writer.WriteStartAttribute("calle");
                writer.WriteString(comprobante.Emisor.DomicilioFiscal.Calle.Trim());
                writer.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                {
                    writer.WriteStartAttribute("noExterior");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.NoExterior.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                {
                    writer.WriteStartAttribute("noInterior");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.NoInterior.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                {
                    writer.WriteStartAttribute("colonia");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Colonia.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                {
                    writer.WriteStartAttribute("localidad");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Localidad.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                {
                    writer.WriteStartAttribute("referencia");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Referencia.Trim());
                    writer.WriteEndAttribute();
                }
                writer.WriteStartAttribute("municipio");
                writer.WriteString(comprobante.Emisor.DomicilioFiscal.Municipio.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("estado");
                writer.WriteString(comprobante.Emisor.DomicilioFiscal.Estado.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("pais");
                writer.WriteString(comprobante.Emisor.DomicilioFiscal.Pais.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("codigoPostal");
                writer.WriteString(comprobante.Emisor.DomicilioFiscal.CodigoPostal.Trim());
                writer.WriteEndAttribute();
                writer.WriteEndElement();
                // ExpedidoEn is written only when present; pais is its one unconditional
                // attribute.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    writer.WriteStartElement("ExpedidoEn");
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                    {
                        writer.WriteStartAttribute("calle");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Calle.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                    {
                        writer.WriteStartAttribute("noExterior");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.NoExterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                    {
                        writer.WriteStartAttribute("noInterior");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.NoInterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                    {
                        writer.WriteStartAttribute("colonia");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Colonia.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                    {
                        writer.WriteStartAttribute("localidad");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Localidad.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                    {
                        writer.WriteStartAttribute("referencia");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Referencia.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                    {
                        writer.WriteStartAttribute("municipio");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Municipio.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                    {
                        writer.WriteStartAttribute("estado");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Estado.Trim());
                        writer.WriteEndAttribute();
                    }
                    writer.WriteStartAttribute("pais");
                    writer.WriteString(comprobante.Emisor.ExpedidoEn.Pais.Trim());
                    writer.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                    {
                        writer.WriteStartAttribute("codigoPostal");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.CodigoPostal.Trim());
                        writer.WriteEndAttribute();
                    }
                    writer.WriteEndElement();
                }
                // The regime is a child element with a Regimen attribute, placed inside Emisor.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                {
                    writer.WriteStartElement("RegimenFiscal");
                    writer.WriteStartAttribute("Regimen");
                    writer.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                    writer.WriteEndAttribute();
                    writer.WriteEndElement();
                }
                // Closes Emisor. This must follow RegimenFiscal so the regime stays inside the
                // issuer.
                writer.WriteEndElement();
                //WRITE TAG RECEPTOR
                writer.WriteStartElement("Receptor");
                // The Receptor element always contains a Domicilio element, so Receptor.Domicilio
                // must be present; pais is the one attribute it always has.
                writer.WriteStartAttribute("rfc");
                writer.WriteString(comprobante.Receptor.RFC.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartAttribute("nombre");
                writer.WriteString(comprobante.Receptor.Nombre.Trim());
                writer.WriteEndAttribute();
                writer.WriteStartElement("Domicilio");
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                {
                    writer.WriteStartAttribute("calle");
                    writer.WriteString(comprobante.Receptor.Domicilio.Calle.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                {
                    writer.WriteStartAttribute("noExterior");
                    writer.WriteString(comprobante.Receptor.Domicilio.NoExterior.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                {
                    writer.WriteStartAttribute("noInterior");
                    writer.WriteString(comprobante.Receptor.Domicilio.NoInterior.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                {
                    writer.WriteStartAttribute("colonia");
                    writer.WriteString(comprobante.Receptor.Domicilio.Colonia.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                {
                    writer.WriteStartAttribute("localidad");
                    writer.WriteString(comprobante.Receptor.Domicilio.Localidad.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                {
                    writer.WriteStartAttribute("referencia");
                    writer.WriteString(comprobante.Receptor.Domicilio.Referencia.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                {
                    writer.WriteStartAttribute("municipio");
                    writer.WriteString(comprobante.Receptor.Domicilio.Municipio.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                {
                    writer.WriteStartAttribute("estado");
                    writer.WriteString(comprobante.Receptor.Domicilio.Estado.Trim());
                    writer.WriteEndAttribute();
                }
                writer.WriteStartAttribute("pais");
                writer.WriteString(comprobante.Receptor.Domicilio.Pais.Trim());
                writer.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                {
                    writer.WriteStartAttribute("codigoPostal");
                    writer.WriteString(comprobante.Receptor.Domicilio.CodigoPostal.Trim());
                    writer.WriteEndAttribute();
                }
                // The first call closes Domicilio and the second closes Receptor.
                writer.WriteEndElement();
                writer.WriteEndElement();
                //WRITE TAG CONCEPTOS
                writer.WriteStartElement("Conceptos");
                // Each concept becomes a Concepto element with customs and property children. Here
                // cantidad is always the real quantity and importe always uses Formato, whereas
                // GeneraCadena writes "1" for payroll and N2 with the foreign-trade complement.
                foreach (ConceptoEntity concepto in comprobante.Conceptos)
                {
                    writer.WriteStartElement("Concepto");
                    writer.WriteStartAttribute("cantidad");
                    writer.WriteString(concepto.Cantidad.ToString(Formato).Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(concepto.Unidad))
                    {
                        writer.WriteStartAttribute("unidad");
                        writer.WriteString(concepto.Unidad.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(concepto.NoIdentificacion))
                    {
                        writer.WriteStartAttribute("noIdentificacion");
                        writer.WriteString(concepto.NoIdentificacion.Trim());
                        writer.WriteEndAttribute();
                    }
                    writer.WriteStartAttribute("descripcion");
                    writer.WriteString(concepto.Descripcion.Trim());
                    writer.WriteEndAttribute();
                    writer.WriteStartAttribute("valorUnitario");
                    writer.WriteString(concepto.ValorUnitario.ToString(Formato).Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                    writer.WriteStartAttribute("importe");
                    writer.WriteString(concepto.Importe.ToString(Formato).Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                    //WRITE TAG INFORMACION ADUANERA
                    if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduaneraEntity ia in concepto.InformacionAduanera)
                        {
                            // One InformacionAduanera element per entry, with numero, fecha and
                            // aduana as attributes.
                            writer.WriteStartElement("InformacionAduanera");
                            writer.WriteStartAttribute("numero");
                            writer.WriteString(ia.Numero.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteStartAttribute("fecha");
                            writer.WriteString(ia.Fecha.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteStartAttribute("aduana");
                            writer.WriteString(ia.Aduana.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                    }
                    //WRITE TAG CUENTA PREDIAL
                    if (concepto.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity predial in concepto.CuentaPredial)
                        {
                            writer.WriteStartElement("CuentaPredial");
                            writer.WriteStartAttribute("numero");
                            writer.WriteString(predial.CuentaPredial.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                    }
                    writer.WriteEndElement();

                }
                writer.WriteEndElement();

                // Impuestos is written even when the entity has no taxes, as an empty element.
                writer.WriteStartElement("Impuestos");
                if (comprobante.Impuestos != null)
                {
                    // These totals are the ones GeneraCadena stores. If it has not run on this
                    // entity, they hold whatever the caller set, and a total without a value is
                    // omitted.
                    if (comprobante.Impuestos.TotalImpuestosRetenidos.HasValue && comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        writer.WriteStartAttribute("totalImpuestosRetenidos");
                        writer.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(Formato).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }

                    if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue && comprobante.Impuestos.Traslados.Count > 0)
                    {
                        writer.WriteStartAttribute("totalImpuestosTrasladados");
                        writer.WriteString(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(Formato).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }
                    // Retenciones and Traslados wrappers are written only when their lists have
                    // entries.
                    if (comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        writer.WriteStartElement("Retenciones");
                        foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                        {
                            writer.WriteStartElement("Retencion");
                            writer.WriteStartAttribute("impuesto");
                            writer.WriteString(retencion.Impuesto.ToString().Trim());
                            writer.WriteEndAttribute();
                            writer.WriteStartAttribute("importe");
                            writer.WriteString(retencion.Importe.ToString(Formato).Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                    if (comprobante.Impuestos.Traslados.Count > 0)
                    {
                        writer.WriteStartElement("Traslados");
                        foreach (TrasladoEntity traslado in comprobante.Impuestos.Traslados)
                        {
                            writer.WriteStartElement("Traslado");
                            writer.WriteStartAttribute("impuesto");
                            writer.WriteString(traslado.Impuesto.ToString().Trim());
                            writer.WriteEndAttribute();
                            writer.WriteStartAttribute("tasa");
                            writer.WriteString(traslado.Tasa.ToString(Formato).Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                            writer.WriteStartAttribute("importe");
                            writer.WriteString(traslado.Importe.ToString(Formato).Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                }
                writer.WriteEndElement();
                // Complemento is written only for local taxes; the other complements are not
                // written by this method.
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        writer.WriteStartElement("Complemento");
                        // The local taxes element is written whenever a local total is set, as
                        // in GeneraCadena.
                        if ((comprobante.Complemento.ImpuestosLocales != null) && ((comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null) || (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)))
                        {
                            writer.WriteStartElement("implocal:ImpuestosLocales");
                            writer.WriteStartAttribute("version");
                            writer.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            writer.WriteEndAttribute();
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            {
                                writer.WriteStartAttribute("TotaldeRetenciones");
                                writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();
                            }
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            {
                                writer.WriteStartAttribute("TotaldeTraslados");
                                writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();
                            }
                            // The list must exist here. Every entry is written, including ones
                            // with a zero Importe that GeneraCadena leaves out of its string.
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                foreach (RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    writer.WriteStartElement("implocal:RetencionesLocales");
                                    writer.WriteStartAttribute("ImpLocRetenido");
                                    writer.WriteString(retencion.ImpLocRetenido.Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteStartAttribute("TasadeRetencion");
                                    writer.WriteString(retencion.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(retencion.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteEndElement();
                                }
                            }
                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                foreach (TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    writer.WriteStartElement("implocal:TrasladosLocales");
                                    writer.WriteStartAttribute("ImpLocTrasladado");
                                    writer.WriteString(traslado.ImpLocTrasladado.Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteStartAttribute("TasadeTraslado");
                                    writer.WriteString(traslado.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(traslado.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteEndElement();
                                }
                            }
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                }
                // Closes the root. Close then flushes the writer and closes the underlying stream.
                writer.WriteEndElement();
                writer.Close();
                // MemoryStream.ToArray still works after the stream is closed, which is why the
                // bytes are read only once the writer has finished.
                result = workStream.ToArray();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return result;
        }

        /// <summary>
        /// Collects the names of missing mandatory fields and throws one Exception that lists them,
        /// or returns normally when nothing is missing. Most text checks compare with string.Empty,
        /// so a null value is not reported; only an exact empty string is.
        /// </summary>
        public void VerificarCamposMandatorios(ComprobanteEntity comprobante, ConfiguracionEntity configuracion)
        {
            try
            {
                List<string> listaCamposVacios = new List<string>();
                if (comprobante != null)
                {
                    if (comprobante.Version == string.Empty)
                        listaCamposVacios.Add("Version");
                    if (comprobante.FechaFormatted == string.Empty)
                        listaCamposVacios.Add("Fecha");
                    // Folio, approval number and approval year are required only in "2.0" and
                    // "2.2", and a value of 0 or below counts as missing.
                    if ((comprobante.Version == "2.0" || comprobante.Version == "2.2") && comprobante.Folio <= 0)
                        listaCamposVacios.Add("Folio");
                    if ((comprobante.Version == "2.0" || comprobante.Version == "2.2") && comprobante.NoAprobacion <= 0)
                        listaCamposVacios.Add("NoAprobacion");
                    if ((comprobante.Version == "2.0" || comprobante.Version == "2.2") && comprobante.AnoAprobacion <= 0)
                        listaCamposVacios.Add("AnoAprobacion");
                    if (comprobante.FormaDePago == string.Empty)
                        listaCamposVacios.Add("FormaDePago");
                    if (comprobante.NoCertificado == string.Empty)
                        listaCamposVacios.Add("NoCertificado");
                    if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                    {
                        if (string.IsNullOrEmpty(comprobante.MetodoDePago))
                            listaCamposVacios.Add("MetodoDePago");
                    }
                    if (comprobante.Emisor != null)
                    {
                        if (comprobante.Emisor.RFC == string.Empty)
                            listaCamposVacios.Add("Emisor.RFC");
                        // The issuer name is required only in "2.0" and "3.0".
                        if (comprobante.Version == "2.0" || comprobante.Version == "3.0")
                        {
                            if (comprobante.Emisor.Nombre == string.Empty)
                                listaCamposVacios.Add("Emisor.Nombre");
                        }
                        // A missing DomicilioFiscal is not reported; only empty parts of an
                        // existing one are.
                        if (comprobante.Emisor.DomicilioFiscal != null)
                        {
                            if (comprobante.Emisor.DomicilioFiscal.Calle == string.Empty)
                                listaCamposVacios.Add("Emisor.DomicilioFiscal.Calle");
                            if (comprobante.Emisor.DomicilioFiscal.Municipio == string.Empty)
                                listaCamposVacios.Add("Emisor.DomicilioFiscal.Municipio");
                            if (comprobante.Emisor.DomicilioFiscal.Estado == string.Empty)
                                listaCamposVacios.Add("Emisor.DomicilioFiscal.Estado");
                            if (comprobante.Emisor.DomicilioFiscal.Pais == string.Empty)
                                listaCamposVacios.Add("Emisor.DomicilioFiscal.Pais");
                            if (comprobante.Emisor.DomicilioFiscal.CodigoPostal == string.Empty)
                                listaCamposVacios.Add("Emisor.DomicilioFiscal.CodigoPostal");
                        }
                    }
                    else
                        listaCamposVacios.Add("Emisor");
                    if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                    {
                        if (string.IsNullOrEmpty(comprobante.Emisor.RegimenFiscal))
                        {
                            listaCamposVacios.Add("Emisor.RegimenFiscal");
                        }
                    }
                    if (comprobante.Receptor != null)
                    {
                        if (comprobante.Receptor.RFC == string.Empty)
                            listaCamposVacios.Add("Receptor.RFC");
                        if (comprobante.Receptor.Domicilio != null)
                        {
                            if (comprobante.Receptor.Domicilio.Pais == string.Empty)
                                listaCamposVacios.Add("Receptor.Domicilio.Pais");
                        }
                    }
                    else
                        listaCamposVacios.Add("Receptor");

                    // A null or empty concept list is reported as "Conceptos". Each concept
                    // reports a zero quantity, an empty description and, for "2.2" and "3.2", a
                    // missing unit.
                    if (comprobante.Conceptos != null && comprobante.Conceptos.Count > 0)
                    {
                        foreach (ConceptoEntity concepto in comprobante.Conceptos)
                        {
                            if (concepto.Cantidad == 0)
                                listaCamposVacios.Add("concepto.Cantidad");
                            if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                            {
                                if (string.IsNullOrEmpty(concepto.Unidad))
                                    listaCamposVacios.Add("concepto.Unidad");
                            }
                            if (concepto.Descripcion == string.Empty)
                                listaCamposVacios.Add("concepto.Descripcion");
                        }
                    }
                    else
                        listaCamposVacios.Add("Conceptos");
                    // A retention with an amount of 0 is reported once for every such entry.
                    if (comprobante.Impuestos != null)
                    {
                        if (comprobante.Impuestos.Retenciones != null)
                        {
                            if (comprobante.Impuestos.Retenciones.Count > 0)
                            {
                                foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                                {
                                    if (retencion.Importe == 0)
                                        listaCamposVacios.Add("retencion.Importe");
                                }
                            }
                        }
                    }
                }
                else//No vino el comprobante a timbrar
                    listaCamposVacios.Add("Comprobante");
                // For example, a missing folio and receiver give the message "Faltan Campos
                // mandatorios: Folio, Receptor".
                if (listaCamposVacios.Count > 0)
                {
                    string mensajeError = "Faltan Campos mandatorios: " + string.Join(", ", listaCamposVacios.ToArray());
                    throw new Exception(mensajeError);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Decodes the bytes from GeneraArchivoXml as UTF-8. A byte-order mark at the start of the
        /// bytes is not removed by GetString and stays as the first character.
        /// </summary>
        public string GetArchivoXmlEx(byte[] xml)
        {
            UTF8Encoding enc;
            string result;
            try
            {
                enc = new UTF8Encoding();
                result = enc.GetString(xml);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return result;
        }
        /// <summary>
        /// FileMode.Create makes a new file or truncates an existing one, and the bytes are written
        /// raw with no length prefix. Closing the BinaryWriter also closes the FileStream.
        /// </summary>
        public void GrabarArchivoXml(string xmlFilePath, byte[] xml)
        {
            try
            {
                FileStream xmlStream = new FileStream(xmlFilePath, FileMode.Create, FileAccess.ReadWrite);
                BinaryWriter bites = new BinaryWriter(xmlStream);
                bites.Write(xml);
                bites.Close();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Null and empty values are dropped, and the rest are trimmed. A value made only of spaces
        /// is not empty, so it is trimmed to "" and kept, which puts two pipes side by side in the
        /// original string.
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
                _fields.Add(field.Trim());
        }
        /// <summary>
        /// Removes pipes, which GeneraCadena uses as separators, turns control whitespace and "/"
        /// into spaces, trims, and collapses runs of spaces. For example, " Av.\tReforma  /  12 "
        /// becomes "Av. Reforma 12". Null or empty input comes back unchanged.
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
                // Each pass halves runs of spaces, so four spaces become two and then one; the
                // loop ends once no double space is left.
                while (Field.Contains("  "))
                    Field = Field.Replace("  ", " ");
            }
            return Field;
        }

        /// <summary>
        /// Applies EliminaCaracteresEspeciales, and for some payroll 1.2 fields also PatronSAT, to
        /// the entity's text fields in place, and returns the same instance. A null comprobante is
        /// returned as null, and null sub-objects are skipped.
        /// </summary>
        public ComprobanteEntity VerificaCaracteresEspeciales(ComprobanteEntity Comprobante, ConfiguracionEntity configuracion)
        {
            if (Comprobante != null)
            {
                Comprobante.CondicionesDePago = EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);
                Comprobante.FormaDePago = EliminaCaracteresEspeciales(Comprobante.FormaDePago);
                Comprobante.MetodoDePago = EliminaCaracteresEspeciales(Comprobante.MetodoDePago);
                Comprobante.NumCtaPago = EliminaCaracteresEspeciales(Comprobante.NumCtaPago);
                Comprobante.MotivoDescuento = EliminaCaracteresEspeciales(Comprobante.MotivoDescuento);
                Comprobante.Serie = EliminaCaracteresEspeciales(Comprobante.Serie);
                Comprobante.LugarExpedicion = EliminaCaracteresEspeciales(Comprobante.LugarExpedicion);
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    Comprobante.Emisor.RFC = EliminaCaracteresEspeciales(Comprobante.Emisor.RFC);
                    if (Comprobante.Emisor.DomicilioFiscal != null)
                    {
                        Comprobante.Emisor.DomicilioFiscal.Calle = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Calle);
                        Comprobante.Emisor.DomicilioFiscal.CodigoPostal = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.CodigoPostal);
                        Comprobante.Emisor.DomicilioFiscal.Colonia = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Colonia);
                        Comprobante.Emisor.DomicilioFiscal.Estado = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Estado);
                        Comprobante.Emisor.DomicilioFiscal.Localidad = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Localidad);
                        Comprobante.Emisor.DomicilioFiscal.Municipio = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Municipio);
                        Comprobante.Emisor.DomicilioFiscal.NoExterior = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.NoExterior);
                        Comprobante.Emisor.DomicilioFiscal.NoInterior = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.NoInterior);
                        Comprobante.Emisor.DomicilioFiscal.Pais = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Pais);
                        Comprobante.Emisor.DomicilioFiscal.Referencia = EliminaCaracteresEspeciales(Comprobante.Emisor.DomicilioFiscal.Referencia);
                    }
                    if (Comprobante.Emisor.ExpedidoEn != null)
                    {
                        Comprobante.Emisor.ExpedidoEn.Calle = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Calle);
                        Comprobante.Emisor.ExpedidoEn.CodigoPostal = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.CodigoPostal);
                        Comprobante.Emisor.ExpedidoEn.Colonia = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Colonia);
                        Comprobante.Emisor.ExpedidoEn.Estado = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Estado);
                        Comprobante.Emisor.ExpedidoEn.Localidad = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Localidad);
                        Comprobante.Emisor.ExpedidoEn.Municipio = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Municipio);
                        Comprobante.Emisor.ExpedidoEn.NoExterior = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.NoExterior);
                        Comprobante.Emisor.ExpedidoEn.NoInterior = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.NoInterior);
                        Comprobante.Emisor.ExpedidoEn.Pais = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Pais);
                        Comprobante.Emisor.ExpedidoEn.Referencia = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.Referencia);
                        Comprobante.Emisor.ExpedidoEn.LugarExpedicion = EliminaCaracteresEspeciales(Comprobante.Emisor.ExpedidoEn.LugarExpedicion);
                    }
                }
                // The regime and the original folio series are cleaned only in "2.2" and "3.2".
                if (Comprobante.Version == "2.2" || Comprobante.Version == "3.2")
                {
                    if (Comprobante.Emisor != null)
                    {
                        if (Comprobante.Emisor.RegimenFiscal != null)
                            Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                    }
                    if (Comprobante.SerieFolioFiscalOrig != null)
                        Comprobante.SerieFolioFiscalOrig = EliminaCaracteresEspeciales(Comprobante.SerieFolioFiscalOrig);
                }
                if (Comprobante.Receptor != null)
                {
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                    Comprobante.Receptor.RFC = EliminaCaracteresEspeciales(Comprobante.Receptor.RFC);
                    if (Comprobante.Receptor.Domicilio != null)
                    {
                        Comprobante.Receptor.Domicilio.Calle = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Calle);
                        Comprobante.Receptor.Domicilio.CodigoPostal = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.CodigoPostal);
                        Comprobante.Receptor.Domicilio.Colonia = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Colonia);
                        Comprobante.Receptor.Domicilio.Estado = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Estado);
                        Comprobante.Receptor.Domicilio.Localidad = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Localidad);
                        Comprobante.Receptor.Domicilio.Municipio = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Municipio);
                        Comprobante.Receptor.Domicilio.NoExterior = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.NoExterior);
                        Comprobante.Receptor.Domicilio.NoInterior = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.NoInterior);
                        Comprobante.Receptor.Domicilio.Pais = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Pais);
                        Comprobante.Receptor.Domicilio.Referencia = EliminaCaracteresEspeciales(Comprobante.Receptor.Domicilio.Referencia);
                    }
                }
                // Concept text fields and each customs office are cleaned. Customs numbers and
                // dates are left as they are.
                if (Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
                    foreach (ConceptoEntity concepto in Comprobante.Conceptos)
                    {
                        concepto.Descripcion = EliminaCaracteresEspeciales(concepto.Descripcion);
                        concepto.NoIdentificacion = EliminaCaracteresEspeciales(concepto.NoIdentificacion);
                        concepto.Unidad = EliminaCaracteresEspeciales(concepto.Unidad);
                        if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                            foreach (InformacionAduaneraEntity ia in concepto.InformacionAduanera)
                            {
                                ia.Aduana = EliminaCaracteresEspeciales(ia.Aduana);
                            }
                    }

                //WRITE TAG COMPLEMENTO NOMINA
                if (Comprobante.Complemento != null && Comprobante.Complemento.NominaEntity != null)
                {
                    // Cleans the payroll 1.1 text fields and those of its perceptions, deductions
                    // and overtime entries.
                    NominaEntity n = Comprobante.Complemento.NominaEntity;
                    n.Curp = EliminaCaracteresEspeciales(n.Curp);
                    n.Departamento = EliminaCaracteresEspeciales(n.Departamento);
                    n.PeriodicidadPago = EliminaCaracteresEspeciales(n.PeriodicidadPago);
                    n.Puesto = EliminaCaracteresEspeciales(n.Puesto);
                    n.RegistroPatronal = EliminaCaracteresEspeciales(n.RegistroPatronal);
                    n.TipoContrato = EliminaCaracteresEspeciales(n.TipoContrato);
                    n.TipoJornada = EliminaCaracteresEspeciales(n.TipoJornada);
                    n.Version = EliminaCaracteresEspeciales(n.Version);
                    if (n.PercepcionesEntity != null && n.PercepcionesEntity.PersepcionEntity.Count > 0)
                        foreach (PercepcionEntity p in n.PercepcionesEntity.PersepcionEntity)
                        {
                            p.Clave = EliminaCaracteresEspeciales(p.Clave);
                            p.Concepto = EliminaCaracteresEspeciales(p.Concepto);
                        }
                    if (n.DeduccionesEntity != null && n.DeduccionesEntity.DeduccionEntity.Count > 0)
                        foreach (DeduccionEntity d in n.DeduccionesEntity.DeduccionEntity)
                        {
                            d.Clave = EliminaCaracteresEspeciales(d.Clave);
                            d.Concepto = EliminaCaracteresEspeciales(d.Concepto);
                        }
                    if (n.HorasExtraEntity != null && n.HorasExtraEntity.Count > 0)
                        foreach (HoraExtraEntity h in n.HorasExtraEntity)
                        {
                            h.TipoHoras = EliminaCaracteresEspeciales(h.TipoHoras);
                        }
                    // n is the same object as NominaEntity, so this assignment leaves the entity
                    // unchanged.
                    Comprobante.Complemento.NominaEntity = n;
                }
                // The list is rebuilt from the same objects in the same order, so the entries keep
                // their order and identity.
                if (Comprobante.Complemento != null && Comprobante.Complemento.NominaEntity12 != null)
                {
                    List<Entities.Complementos.Nomina12.NominaEntity> ListaComplementoNomina = new List<Entities.Complementos.Nomina12.NominaEntity>();
                    foreach (Entities.Complementos.Nomina12.NominaEntity n1 in Comprobante.Complemento.NominaEntity12)
                    {
                        Entities.Complementos.Nomina12.NominaEntity n = n1;
                        n.TipoNomina = EliminaCaracteresEspeciales(n.TipoNomina);
                        if (n.Emisor != null)
                        {
                            n.Emisor.Curp = EliminaCaracteresEspeciales(n.Emisor.Curp);
                            n.Emisor.RegistroPatronal = EliminaCaracteresEspeciales(n.Emisor.RegistroPatronal);
                            n.Emisor.RfcPatronOrigen = EliminaCaracteresEspeciales(n.Emisor.RfcPatronOrigen);
                            if (n.Emisor.EntidadSNCF != null)
                                n.Emisor.EntidadSNCF.OrigenRecurso = EliminaCaracteresEspeciales(n.Emisor.EntidadSNCF.OrigenRecurso);
                        }
                        if (n.Receptor != null)
                        {
                            n.Receptor.Antigüedad = EliminaCaracteresEspeciales(n.Receptor.Antigüedad);
                            n.Receptor.Curp = EliminaCaracteresEspeciales(n.Receptor.Curp);
                            // Here the text is cleaned first and then filtered and cut to 100
                            // characters, so a space left at position 100 stays in the result.
                            n.Receptor.Departamento = PatronSAT(EliminaCaracteresEspeciales(n.Receptor.Departamento), 100);
                            n.Receptor.Puesto = PatronSAT(EliminaCaracteresEspeciales(n.Receptor.Puesto), 100);
                            n.Receptor.NumEmpleado = EliminaCaracteresEspeciales(n.Receptor.NumEmpleado);
                            n.Receptor.NumSeguridadSocial = EliminaCaracteresEspeciales(n.Receptor.NumSeguridadSocial);
                            n.Receptor.PeriodicidadPago = EliminaCaracteresEspeciales(n.Receptor.PeriodicidadPago);
                            n.Receptor.RiesgoPuesto = EliminaCaracteresEspeciales(n.Receptor.RiesgoPuesto);
                            n.Receptor.Sindicalizado = EliminaCaracteresEspeciales(n.Receptor.Sindicalizado);
                            n.Receptor.TipoContrato = EliminaCaracteresEspeciales(n.Receptor.TipoContrato);
                            n.Receptor.TipoJornada = EliminaCaracteresEspeciales(n.Receptor.TipoJornada);
                            n.Receptor.TipoRegimen = EliminaCaracteresEspeciales(n.Receptor.TipoRegimen);
                            n.Receptor.Banco = EliminaCaracteresEspeciales(n.Receptor.Banco);
                            n.Receptor.CuentaBancaria = EliminaCaracteresEspeciales(n.Receptor.CuentaBancaria);
                            n.Receptor.ClaveEntFed = EliminaCaracteresEspeciales(n.Receptor.ClaveEntFed);
                            if (n.Receptor.SubContrataciones != null && n.Receptor.SubContrataciones.Count > 0)
                                foreach (Entities.Complementos.Nomina12.SubContratacionEntity s in n.Receptor.SubContrataciones)
                                {
                                    s.RfcLabora = EliminaCaracteresEspeciales(s.RfcLabora);
                                }
                        }
                        if (n.Percepciones != null && n.Percepciones.Percepciones != null && n.Percepciones.Percepciones.Count > 0)
                        {
                            foreach (Entities.Complementos.Nomina12.PercepcionEntity p in n.Percepciones.Percepciones)
                            {
                                p.TipoPercepcion = EliminaCaracteresEspeciales(p.TipoPercepcion);
                                p.Clave = EliminaCaracteresEspeciales(p.Clave);
                                // Here the order is reversed: filtering and cutting come first,
                                // and the cleaning afterwards trims and collapses spaces in the
                                // cut text.
                                p.Concepto = EliminaCaracteresEspeciales(PatronSAT(p.Concepto, 100));

                                if (p.HorasExtra != null)
                                    foreach (Entities.Complementos.Nomina12.HorasExtraEntity h in p.HorasExtra)
                                    {
                                        h.TipoHoras = EliminaCaracteresEspeciales(h.TipoHoras);
                                    }
                            }
                        }
                        if (n.Deducciones != null && n.Deducciones.Deducciones != null && n.Deducciones.Deducciones.Count > 0)
                        {
                            foreach (Entities.Complementos.Nomina12.DeduccionEntity d in n.Deducciones.Deducciones)
                            {
                                d.TipoDeduccion = EliminaCaracteresEspeciales(d.TipoDeduccion);
                                d.Clave = EliminaCaracteresEspeciales(d.Clave);
                                d.Concepto = PatronSAT(EliminaCaracteresEspeciales(d.Concepto), 100);
                            }
                        }
                        if (n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                            foreach (Entities.Complementos.Nomina12.OtroPagoEntity op in n.OtrosPagos)
                            {
                                op.TipoOtroPago = EliminaCaracteresEspeciales(op.TipoOtroPago);
                                op.Clave = EliminaCaracteresEspeciales(op.Clave);
                                op.Concepto = EliminaCaracteresEspeciales(op.Concepto);
                            }
                        if (n.Incapacidades != null)
                            foreach (Entities.Complementos.Nomina12.IncapacidadEntity i in n.Incapacidades)
                            {
                                i.TipoIncapacidad = EliminaCaracteresEspeciales(i.TipoIncapacidad);
                            }
                        ListaComplementoNomina.Add(n);
                    }
                    Comprobante.Complemento.NominaEntity12 = ListaComplementoNomina;
                }

                // Cleans the notary complement's property addresses, notary data and the names and
                // ids of sellers and buyers.
                if (Comprobante.Complemento != null && Comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    Entities.NotariosPublicosEntity.NotariosPublicosEntity np = Comprobante.Complemento.NotariosPublicosEntity;
                    np.Version = EliminaCaracteresEspeciales(np.Version);
                    if (np.DescInmuebles != null)
                        foreach (Entities.NotariosPublicosEntity.DescInmueble i in np.DescInmuebles)
                        {
                            i.Calle = EliminaCaracteresEspeciales(i.Calle);
                            i.CodigoPostal = EliminaCaracteresEspeciales(i.CodigoPostal);
                            i.Estado = EliminaCaracteresEspeciales(i.Estado);
                            i.Localidad = EliminaCaracteresEspeciales(i.Localidad);
                            i.Municipio = EliminaCaracteresEspeciales(i.Municipio);
                            i.NoExterior = EliminaCaracteresEspeciales(i.NoExterior);
                            i.NoInterior = EliminaCaracteresEspeciales(i.NoInterior);
                            i.Pais = EliminaCaracteresEspeciales(i.Pais);
                            i.Referencia = EliminaCaracteresEspeciales(i.Referencia);
                            i.TipoInmueble = EliminaCaracteresEspeciales(i.TipoInmueble);
                        }
                    if (np.DatosNotario != null)
                    {
                        np.DatosNotario.Adscripcion = EliminaCaracteresEspeciales(np.DatosNotario.Adscripcion);
                        np.DatosNotario.CURP = EliminaCaracteresEspeciales(np.DatosNotario.CURP);
                        np.DatosNotario.EntidadFederativa = EliminaCaracteresEspeciales(np.DatosNotario.EntidadFederativa);
                    }
                    if (np.DatosEnajenante != null)
                    {
                        np.DatosEnajenante.CoproSocConyugalE = EliminaCaracteresEspeciales(np.DatosEnajenante.CoproSocConyugalE);
                        if (np.DatosEnajenante.DatosUnEnajenante != null)
                        {
                            np.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno = EliminaCaracteresEspeciales(np.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                            np.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno = EliminaCaracteresEspeciales(np.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                            np.DatosEnajenante.DatosUnEnajenante.CURP = EliminaCaracteresEspeciales(np.DatosEnajenante.DatosUnEnajenante.CURP);
                            np.DatosEnajenante.DatosUnEnajenante.Nombre = EliminaCaracteresEspeciales(np.DatosEnajenante.DatosUnEnajenante.Nombre);
                            np.DatosEnajenante.DatosUnEnajenante.RFC = EliminaCaracteresEspeciales(np.DatosEnajenante.DatosUnEnajenante.RFC);
                        }
                        if (np.DatosEnajenante.DatosEnajenanteCopSC != null)
                        {
                            foreach (Entities.NotariosPublicosEntity.DatosEnajenanteCopSC e in np.DatosEnajenante.DatosEnajenanteCopSC)
                            {
                                e.ApellidoMaterno = EliminaCaracteresEspeciales(e.ApellidoMaterno);
                                e.ApellidoPaterno = EliminaCaracteresEspeciales(e.ApellidoPaterno);
                                e.CURP = EliminaCaracteresEspeciales(e.CURP);
                                e.Nombre = EliminaCaracteresEspeciales(e.Nombre);
                                e.RFC = EliminaCaracteresEspeciales(e.RFC);
                            }
                        }
                    }
                    if (np.DatosAdquiriente != null)
                    {
                        np.DatosAdquiriente.CoproSocConyugalE = EliminaCaracteresEspeciales(np.DatosAdquiriente.CoproSocConyugalE);
                        if (np.DatosAdquiriente.DatosAdquirientesCopSC != null)
                        {
                            foreach (Entities.NotariosPublicosEntity.DatosAdquirientesCopSC e in np.DatosAdquiriente.DatosAdquirientesCopSC)
                            {
                                e.ApellidoMaterno = EliminaCaracteresEspeciales(e.ApellidoMaterno);
                                e.ApellidoPaterno = EliminaCaracteresEspeciales(e.ApellidoPaterno);
                                e.CURP = EliminaCaracteresEspeciales(e.CURP);
                                e.Nombre = EliminaCaracteresEspeciales(e.Nombre);
                                e.RFC = EliminaCaracteresEspeciales(e.RFC);
                            }
                        }
                        if (np.DatosAdquiriente.DatosUnAdquiriente != null)
                        {
                            np.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno = EliminaCaracteresEspeciales(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                            np.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno = EliminaCaracteresEspeciales(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                            np.DatosAdquiriente.DatosUnAdquiriente.CURP = EliminaCaracteresEspeciales(np.DatosAdquiriente.DatosUnAdquiriente.CURP);
                            np.DatosAdquiriente.DatosUnAdquiriente.Nombre = EliminaCaracteresEspeciales(np.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                            np.DatosAdquiriente.DatosUnAdquiriente.RFC = EliminaCaracteresEspeciales(np.DatosAdquiriente.DatosUnAdquiriente.RFC);
                        }
                    }
                }
                // Cleans each partial-construction entry and, when present, its property address.
                if (Comprobante.Complemento != null && Comprobante.Complemento.ServiciosParcialesContruccion != null && Comprobante.Complemento.ServiciosParcialesContruccion.Count > 0)
                {
                    foreach (Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity spc in Comprobante.Complemento.ServiciosParcialesContruccion)
                    {
                        spc.Version = EliminaCaracteresEspeciales(spc.Version);
                        spc.NumPerLicoAut = EliminaCaracteresEspeciales(spc.NumPerLicoAut);
                        if (spc.Inmueble != null)
                        {
                            Entities.Servicios_parciales_construccion.CLS_Inmueble i = spc.Inmueble;
                            i.Calle = EliminaCaracteresEspeciales(i.Calle);
                            i.CodigoPostal = EliminaCaracteresEspeciales(i.CodigoPostal);
                            i.Colonia = EliminaCaracteresEspeciales(i.Colonia);
                            i.Estado = EliminaCaracteresEspeciales(i.Estado);
                            i.Localidad = EliminaCaracteresEspeciales(i.Localidad);
                            i.Municipio = EliminaCaracteresEspeciales(i.Municipio);
                            i.NoExterior = EliminaCaracteresEspeciales(i.NoExterior);
                            i.NoInterior = EliminaCaracteresEspeciales(i.NoInterior);
                            i.Referencia = EliminaCaracteresEspeciales(i.Referencia);
                        }
                    }
                }

            }
            return Comprobante;
        }

        /// <summary>
        /// Keeps only the characters in the allowed set among the first Longitud characters of the
        /// input. Longitud counts input characters, not kept ones, so the result can be shorter:
        /// with Longitud 5, "ab.cdef" looks at "ab.cd" and returns "abcd". Null or empty input
        /// returns "".
        /// </summary>
        public string PatronSAT(string Concepto, int Longitud)
        {
            // Allowed set: ASCII letters and digits, space, a fixed list of punctuation and the
            // Spanish accented letters. The period, slash, parentheses, "#" and "|" are not in it,
            // so "Sr. Gerente (Ventas)" becomes "Sr Gerente Ventas".
            string Patron = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789 Ññ!%'&\"´-:;<=>{}@_,\\~áéíóúÁÉÍÓÚüÜ";
            string str = "";

            //recorrer string y eliminar caracteres raros.
            if (!string.IsNullOrEmpty(Concepto))
            {
                for (int i = 0; i < Concepto.Length; ++i)
                {
                    // Characters past Longitud are still visited but never kept.
                    if (i < Longitud)
                    {
                        if (Patron.Contains(Concepto[i].ToString()))
                        {
                            str = str + Concepto[i].ToString();
                        }
                    }
                }
            }
            return str;
        }

        /// <summary>
        /// Reads the stamp date, SAT certificate number, both seals and the UUID from the first
        /// stamp element of the XML. Text that is not well-formed XML makes LoadXml throw, and null
        /// or empty input throws an Exception.
        /// </summary>
        public TimbreFiscalDigitalEntity GetTimbreFiscalDigital(string CFDXML)
        {
            if (!string.IsNullOrEmpty(CFDXML))
            {
                XmlDocument Dom = new XmlDocument();
                Dom.LoadXml(CFDXML);

                TimbreFiscalDigitalEntity tfd = new TimbreFiscalDigitalEntity();

                string nodo = "tfd:TimbreFiscalDigital";
                string attToCheck = "FechaTimbrado";
                string att = GetAttributeFromNode(Dom, nodo, attToCheck);
                // The prefixed tag is tried first; when it yields no FechaTimbrado, the unprefixed
                // tag is tried and, if that works, used for the other attributes as well.
                if (string.IsNullOrEmpty(att))
                {
                    att = GetAttributeFromNode(Dom, "TimbreFiscalDigital", attToCheck);
                    if (!string.IsNullOrEmpty(att))
                        nodo = "TimbreFiscalDigital";
                }
                if (!string.IsNullOrEmpty(att))
                    tfd.FechaTimbrado = DateTime.Parse(att);
                tfd.noCertificadoSAT = GetAttributeFromNode(Dom, nodo, "noCertificadoSAT");
                tfd.selloCFD = GetAttributeFromNode(Dom, nodo, "selloCFD");
                tfd.selloSAT = GetAttributeFromNode(Dom, nodo, "selloSAT");
                tfd.UUID = GetAttributeFromNode(Dom, nodo, "UUID");

                return tfd;
            }
            else
                throw (new Exception("No recibí los parámetros necesarios para ejecutar esta función."));
        }

        /// <summary>
        /// Reads the date, amount, currency and payment form from the first payment element.
        /// Attributes that are missing come back as "".
        /// </summary>
        public Entities.Complementos.RecepcionPagos.CLS_Pago GetPago(string CFDXML)
        {
            if (!string.IsNullOrEmpty(CFDXML))
            {
                XmlDocument Dom = new XmlDocument();
                Dom.LoadXml(CFDXML);

                Entities.Complementos.RecepcionPagos.CLS_Pago rp = new Entities.Complementos.RecepcionPagos.CLS_Pago();

                string path = string.Empty;

                // The prefix is picked by searching the raw text: "pagos10:Pago" anywhere selects
                // that prefix, and otherwise "pago10:Pago" is used.
                if (CFDXML.Contains("pagos10:Pago"))
                    path = "pagos10:Pago";
                else
                    path = "pago10:Pago";

                rp.FechaPago = GetAttributeFromNode(Dom, path, "FechaPago");
                rp.Monto = GetAttributeFromNode(Dom, path, "Monto");
                // MonedaP and FormaDePagoP are filled from the attributes of the same name.
                rp.MonedaP = GetAttributeFromNode(Dom, path, "MonedaP");
                rp.FormaDePagoP = GetAttributeFromNode(Dom, path, "FormaDePagoP");

                return rp;
            }
            else
                throw (new Exception("No recibí los parámetros necesarios para ejecutar esta función."));
        }

        /// <summary>
        /// Reads the same four attributes as GetPago from the first "pago20:Pago" element.
        /// </summary>
        public Entities.Complementos.RecepcionPagos.CLS_Pago GetPago20(string CFDXML)
        {
            if (!string.IsNullOrEmpty(CFDXML))
            {
                XmlDocument Dom = new XmlDocument();
                Dom.LoadXml(CFDXML);

                Entities.Complementos.RecepcionPagos.CLS_Pago rp = new Entities.Complementos.RecepcionPagos.CLS_Pago();

                string path = string.Empty;

                if (CFDXML.Contains("pago20:Pagos"))
                    path = "pago20:Pago";
                else
                    path = "pago20:Pago";

                rp.FechaPago = GetAttributeFromNode(Dom, path, "FechaPago");
                rp.Monto = GetAttributeFromNode(Dom, path, "Monto");
                rp.MonedaP = GetAttributeFromNode(Dom, path, "MonedaP");
                rp.FormaDePagoP = GetAttributeFromNode(Dom, path, "FormaDePagoP");

                return rp;
            }
            else
                throw (new Exception("No recibí los parámetros necesarios para ejecutar esta función."));
        }



        /// <summary>
        /// Returns the value of a root-element attribute, or "" when it is not present. A null
        /// document or an empty name throws ArgumentException.
        /// </summary>
        public string GetDocumentAttribute(XmlDocument Document, string AttributeName)
        {
            string result = "";
            if (Document != null && !string.IsNullOrEmpty(AttributeName))
            {
                if (Document.DocumentElement != null && Document.DocumentElement.Attributes != null && Document.DocumentElement.Attributes.Count > 0)
                {
                    foreach (XmlAttribute a in Document.DocumentElement.Attributes)
                    {
                        // The comparison ignores case and uses the qualified name, so "version"
                        // matches "Version", and a prefixed attribute has to be asked for with its
                        // prefix.
                        if (string.Compare(AttributeName, a.Name, true) == 0)
                        {
                            result = a.Value;
                            break;
                        }
                    }
                }
            }
            else
                throw (new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función."));
            return result;
        }
        /// <summary>
        /// Returns an attribute of the first element with the given qualified tag name, or "" when
        /// the element or the attribute is missing. A null document or an empty name throws
        /// ArgumentException.
        /// </summary>
        public string GetAttributeFromNode(XmlDocument Document, string NodeName, string AttributeName)
        {
            string result = "";
            if (Document != null && !string.IsNullOrEmpty(NodeName) && !string.IsNullOrEmpty(AttributeName))
            {
                // GetElementsByTagName matches the qualified name, prefix included, and only the
                // first match in document order is read.
                XmlNodeList nodes = Document.GetElementsByTagName(NodeName);
                if (nodes != null && nodes.Count > 0 && nodes.Item(0).Attributes != null && nodes.Item(0).Attributes.Count > 0)
                {
                    foreach (XmlAttribute a in nodes.Item(0).Attributes)
                    {
                        if (string.Compare(AttributeName, a.Name, true) == 0)
                        {
                            result = a.Value;
                            break;
                        }
                    }
                }
            }
            else
                throw (new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función."));
            return result;
        }
        /// <summary>
        /// Checks a Base64 seal against the UTF-8 bytes of the original string with the
        /// certificate's RSA public key. It returns the name of the hash that verifies, or "" when
        /// none does. Bad arguments and certificates that cannot be loaded throw.
        /// </summary>
        public string ValidateData(string CertificateFileName, string OriginalString, string DigitalSeal)
        {
            if (string.IsNullOrEmpty(CertificateFileName) || !File.Exists(CertificateFileName))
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
            string result = "";
            // BouncyCastle reads the certificate file first. If it fails, the framework
            // X509Certificate loader is tried in the outer catch below.
            X509CertificateParser p = new X509CertificateParser();
            Org.BouncyCastle.X509.X509Certificate cert;
            System.Security.Cryptography.X509Certificates.X509Certificate publicKey;
            FirebirdCryptography desencriptador = new FirebirdCryptography();
            System.Security.Cryptography.RSACryptoServiceProvider publicKey2 = null;
            try
            {
                cert = p.ReadCertificate(File.ReadAllBytes(CertificateFileName));
                try
                {
                    RsaKeyParameters pkey = (RsaKeyParameters)cert.GetPublicKey();
                    RSAParameters rsaParams = new RSAParameters();
                    // ToByteArrayUnsigned drops the sign byte that a BigInteger may carry, because
                    // RSAParameters expects unsigned big-endian bytes.
                    rsaParams.Exponent = pkey.Exponent.ToByteArrayUnsigned();
                    rsaParams.Modulus = pkey.Modulus.ToByteArrayUnsigned();
                    publicKey2 = new System.Security.Cryptography.RSACryptoServiceProvider();
                    publicKey2.ImportParameters(rsaParams);
                }
                catch (Exception)
                {
                    // If the key is not RSA, or cannot be converted, the framework loader below
                    // is tried.
                    throw;
                }
            }
            catch (Exception ex)
            {
                // If BouncyCastle cannot parse the certificate, the framework X509Certificate
                // loader is tried.
                try
                {
                    // Fallback path: the framework loader and FirebirdCryptography produce the RSA
                    // provider. If any step here fails, the error is reported with the message of
                    // the first failure.
                    publicKey = new System.Security.Cryptography.X509Certificates.X509Certificate(CertificateFileName);
                    try
                    {
                        publicKey2 = desencriptador.GetPublicKeyFromX509Certificate(publicKey);
                    }
                    catch (Exception keyException)
                    {
                        throw new Exception(string.Format("Error al validar la encriptación del certificado, {0}", keyException.Message), keyException);
                    }
                }
                catch (Exception)
                {
                    throw new Exception(string.Format("Error al validar la encriptación del certificado, {0}", ex.Message), ex);
                }
            }
            if (publicKey2 == null)
            {
                throw new Exception("Certificado no válido");
            }
            // FromBase64String sits outside the try below, so an invalid seal raises
            // FormatException directly and not the wrapped "Error al validar el sello".
            byte[] bytValue = Encoding.UTF8.GetBytes(OriginalString);
            byte[] signedData = Convert.FromBase64String(DigitalSeal);
            try
            {
                // MD5, SHA1 and SHA256 are tried in that order, and a later match replaces an
                // earlier one. A seal made with SHA256 verifies only on the third check, so the
                // result is "SHA256".
                string valido = "MD5";
                if (publicKey2.VerifyData(bytValue, CryptoConfig.MapNameToOID(valido), signedData))
                {
                    result = valido;
                }
                valido = "SHA1";
                if (publicKey2.VerifyData(bytValue, CryptoConfig.MapNameToOID(valido), signedData))
                {
                    result = valido;
                }
                valido = "SHA256";
                if (publicKey2.VerifyData(bytValue, CryptoConfig.MapNameToOID(valido), signedData))
                {
                    result = valido;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error al validar el sello", ex);
            }
            return result;
        }
        /// <summary>
        /// True when the framework can build a certificate from the file; every exception, a
        /// missing file included, becomes false.
        /// </summary>
        public bool ValidateCertificate(string CertificateFileName)
        {
            try
            {
                System.Security.Cryptography.X509Certificates.X509Certificate cert = new System.Security.Cryptography.X509Certificates.X509Certificate(CertificateFileName);
                return true;
            }
            catch
            {
                return false;
            }
        }


        /// <summary>
        /// Cancels the UUIDs through CFDiService and returns the acknowledgment exactly as
        /// received, as Base64 text. AcuseXml receives the decoded text, with ASCII decoding that
        /// turns non-ASCII bytes into "?", or "" when there is no acknowledgment.
        /// </summary>
        public string EdicomCancelaCFDI(string user, string pass, string rfc, string[] uuid, byte[] pfx, string pfxPassword, out string AcuseXml)
        {
            string statuscode = "";
            using (CFDiService PAC = new CFDiService())
            {
                CancelaResponse Resp = PAC.cancelaCFDi(user, pass, rfc, uuid, pfx, pfxPassword);
                statuscode = Resp.ack;
                if (!string.IsNullOrEmpty(Resp.ack))
                {
                    byte[] xml = Convert.FromBase64String(Resp.ack);
                    ASCIIEncoding enc = new ASCIIEncoding();
                    AcuseXml = enc.GetString(xml);
                }
                else
                    AcuseXml = "";
            }
            return statuscode;
        }

        /// <summary>
        /// A random non-negative number is passed both to token creation and to the cancel call,
        /// and the method returns CFD3.CancelTimbre's result.
        /// </summary>
        public bool EcoDexCancelaCFDI(string rfc, string uuid, string IdIntegrator, bool EnProduccion)
        {
            var rnd = new Random();
            long numero = rnd.Next();
            var token = CFD3.CreateToken(rfc, numero, IdIntegrator, "", EnProduccion);
            if (CFD3.CancelTimbre(rfc, token, numero, uuid, EnProduccion))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Returns true once the cancel call comes back and false on any exception. An invalid UUID
        /// makes Guid.Parse throw, so the method returns false without calling the service.
        /// </summary>
        public bool EcoDexCancelaCFDIex(string rfc, string uuid, string IdIntegrator, bool EnProduccion)
        {
            string token;
            var rnd = new Random();
            long numero = rnd.Next();
            try
            {
                token = CFD3.EncodeTo64("00000000-0000-0000-0000-000000000000");

                var uuidArray = new List<Guid>();
                Guid uuidGuid = new Guid();
                uuidGuid = Guid.Parse(uuid);
                uuidArray.Add(uuidGuid);
                using (var ecoDex = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient())
                {
                    var respuesta = ecoDex.CancelaTimbrado(token, uuidArray.ToArray(), rfc, ref numero);
                    return true;
                }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Sends the signed cancellation XML and returns the status code on success. A non-empty
        /// result text counts as failure and is thrown with the "ComercioDigital.Resultado" prefix.
        /// </summary>
        public string ComercioDigitalCancelaCFDI(string username, string password, string xml)
        {
            string stCode = "";
            string resultado = "";

            // The replacement is case-sensitive and applies wherever "utf-8" appears in the text,
            // not only in the declaration.
            xml = xml.Replace("utf-8", "UTF-8").Trim();

            resultado = lib_rest2.H.ws_cancela(username, password, xml, out stCode);

            if (resultado == "")
            { return stCode; }
            else
            { throw new Exception($"ComercioDigital.Resultado: {resultado}"); }
        }

        /// <summary>
        /// Succeeds when the result text begins with "OK" in any case, and returns that text;
        /// anything else is thrown with the "ComercioDigital.Resultado" prefix.
        /// </summary>
        public string ComercioDigitalCancelaCFDI(string username, string password, string RFC, string UUID, string PassPrivada, byte[] Key, byte[] Cer)
        {
            string stCode = "";
            string resultado = "";

            resultado = lib_rest2.H.cancela_uuid(username, password, RFC, UUID, Cer, Key, PassPrivada, false, false);

            if (resultado != string.Empty && string.Compare(resultado.Substring(0, 2), "OK", true) == 0)
                return resultado;
            else
                throw new Exception(string.Format("ComercioDigital.Resultado: {0}", resultado));
        }

        /// <summary>
        /// Uses the same "OK" prefix rule on the message from cancelarPorUUIDconCSD. The
        /// acknowledgment is returned through acuse, and the numeric state is not checked.
        /// </summary>
        public string ComercioDigitalCancelaCFDI33(bool EnProduccion, string username, string password, string tipo2, string rfcEmisor, string uuid, string pve, string b64Key, string b64Cert, string emailE, string emailR, out string acuse)
        {
            int estado = 0;
            string msg = "";

            cte_cancNS.cte_canc cte;
            cte = new cte_cancNS.cte_canc(EnProduccion, username, password);

            cte.cancelarPorUUIDconCSD(tipo2, cte.Tusr, cte.Tpass, rfcEmisor, uuid, pve, b64Key, b64Cert, emailE, emailR, out estado, out msg, out acuse);

            if (msg != string.Empty && string.Compare(msg.Substring(0, 2), "OK", true) == 0)
                return msg;
            else
                throw new Exception(string.Format("ComercioDigital.Resultado: {0}", msg));
        }


        /// <summary>
        /// The pfx bytes are sent in Base64. The first element of the reply becomes AcuseXml,
        /// which is also returned.
        /// </summary>
        public string FacturaInteligenteCancelaCFDI(string user, string pass, string rfc, string[] uuid, byte[] pfx, string pfxPassword, out string AcuseXml)
        {
            // The using block disposes the client even when the call throws.
            using (CFDIFacturaInteligente.FI_TFD PAC = new CFDLib.CFDIFacturaInteligente.FI_TFD())
            {
                string[] Resp = PAC.CancelarCFDI(user, pass, rfc, uuid, Convert.ToBase64String(pfx), pfxPassword);
                AcuseXml = Resp.GetValue(0).ToString();
            }
            return AcuseXml;
        }

        public string FactureHoyCancelaCFDI(string user, string pass, string rfcEmisor, string UUID, byte[] CertFile, byte[] PrivateKeyFile, string KeyPassword, out string acuseXml)
        {
            string resutl = "";
            acuseXml = "";
            return resutl;
        }

        /// <summary>
        /// Returns "" on success. When the reply reports an error, its message is thrown, and the
        /// catch rethrows whatever arrives.
        /// </summary>
        public string FactureHoyCancelaCFDI(string user, string pass, string[] UUIDs, string KeyEncode)
        {
            string resutl = "";
            try
            {
                CFDIFactureHoy.WsEmisionTimbradoService servicio = new CFDIFactureHoy.WsEmisionTimbradoService();
                CFDIFactureHoy.wsResponseBO Resp = null;

                Resp = servicio.Cancelar(user, pass, UUIDs, KeyEncode);
                if (Resp.isError)
                {
                    resutl = Resp.message;
                    throw new Exception(Resp.message);
                }
            }
            catch (Exception ex)
            {
                resutl = ex.Message;
                throw ex;
            }
            return resutl;

        }

        /// <summary>
        /// Same as the KeyEncode overload, but the pfx bytes are encoded with CFD3.EncodeTo64
        /// first.
        /// </summary>
        public string FactureHoyCancelaCFDI(string user, string pass, string[] UUIDs, byte[] pfxFile)
        {
            string resutl = "";
            try
            {
                CFDIFactureHoy.WsEmisionTimbradoService servicio = new CFDIFactureHoy.WsEmisionTimbradoService();
                CFDIFactureHoy.wsResponseBO Resp = servicio.Cancelar(user, pass, UUIDs, CFD3.EncodeTo64(pfxFile));
                if (Resp.isError)
                {
                    resutl = Resp.message;
                    throw new Exception(Resp.message);
                }
            }
            catch (Exception ex)
            {
                resutl = ex.Message;
                throw ex;
            }
            return resutl;
        }

        /// <summary>
        /// Returns "OK" when every UUID reports Cancelado. Otherwise it throws an Exception whose
        /// message joins the other status names with no separator; statuses A and B give "AB".
        /// acusexml is set before that check.
        /// </summary>
        public string InvoiceOneCancelaCFDI(string user, string pass, string rfcEmisor, string[] UUIDs, byte[] pfxFile, string passpfx, out string acusexml)
        {
            string result = "";
            try
            {
                Guid[] UUIDGuids = new Guid[UUIDs.Length];

                // Guid.TryParse leaves Guid.Empty in the slot of a text it cannot parse, so the
                // service receives an empty GUID at that position.
                for (int cont = 0; cont < UUIDs.Length; cont++)
                    Guid.TryParse(UUIDs[cont], out UUIDGuids[cont]);

                CFDIInvoiceOne.TimbreCFDI Ion = new CFDIInvoiceOne.TimbreCFDI();

                CFDIInvoiceOne.IOAcuseCancelacion cancelacion = Ion.cancelaCFDI(user, pass, rfcEmisor, UUIDGuids, CFD3.EncodeTo64(pfxFile), passpfx);
                acusexml = cancelacion.XmlAcuse;

                for (int cont = 0; cont < cancelacion.ComprobantesCancelado.Length; cont++)
                {

                    if (cancelacion.ComprobantesCancelado[cont].Cancelado != CFDIInvoiceOne.EnumCancelado.Cancelado)
                        result += cancelacion.ComprobantesCancelado[cont].Cancelado.ToString();
                }

                if (!string.IsNullOrEmpty(result))
                    throw (new Exception(result));

                result = "OK";
            }
            catch (Exception ex)
            {
                result = ex.Message;
                throw ex;
            }
            return result;
        }

        /// <summary>
        /// The "s" pattern gives the sortable form yyyy-MM-ddTHH:mm:ss, with a T between date and
        /// time and no time zone.
        /// </summary>
        public String FormatDateISO8601(DateTime dDate)
        {
            return dDate.ToString("s").Replace(' ', 'T').Replace('/', '-');
        }

        #region comercioDigital

        /// <summary>
        /// Cancels one UUID with the CSD and maps the numeric state into a CfdiStatusInfo. States
        /// 0, 901, 902 and 903 are accepted; any other state throws its status code. Every failure
        /// comes back wrapped with the method-name prefix.
        /// </summary>
        public CfdiStatusInfo ComercioDigitalCancelaCFDI33(bool EnProduccion, string User, string Pass, string tipo2, string rfcEmisor, string uuid, string pve, string b64Key, string b64Cert, string emailE, string emailR, string rfcReceptor, double total, string tipoComprobante)
        {
            try
            {
                int estado = 999;
                string codigoEstatus = "";
                string acuseXml = "";


                cte_cancNS.cte_canc cte;
                cte = new cte_cancNS.cte_canc(EnProduccion, User, Pass);
                // total.ToString() uses the current culture and default formatting, so 1160.5 is
                // sent as "1160.5" where the decimal separator is a period.
                cte.cancelarPorUUIDconCSD(tipo2, cte.Tusr, cte.Tpass, rfcEmisor, uuid, pve, b64Key, b64Cert, emailE, emailR, rfcReceptor, total.ToString(), tipoComprobante, out estado, out codigoEstatus, out acuseXml);

                // estado starts at 999, so a call that does not set it falls into the default case
                // and throws.
                switch (estado)
                {
                    case 0:
                    case 901:
                    case 902:
                    case 903:
                        break;
                    default:
                        throw (new Exception(codigoEstatus));
                }

                CfdiStatusInfo staus = new CfdiStatusInfo();
                staus.PAC = "ComercioDigital";
                staus.Fecha = DateTime.Now;
                staus.UUID = uuid;
                staus.RfcEmisor = rfcEmisor;
                staus.RfcReceptor = rfcReceptor;
                staus.CodigoEstatus = codigoEstatus;
                // 0 means cancelled without acceptance, 901 in process, 902 rejected, and 903 not
                // cancelable. For 903 EstatusCancelacion stays null.
                switch (estado)
                {
                    case 0:// CANCELADO SIN ACEPTACIÓN
                        staus.EstatusCancelacion = "Cancelado";
                        break;
                    case 901:
                        staus.EsCancelable = "Cancelable con aceptación";
                        staus.EstatusCancelacion = "En proceso";
                        break;
                    case 902:
                        staus.EsCancelable = "Cancelable con aceptación";
                        staus.EstatusCancelacion = "Rechazo cancelación";
                        break;
                    case 903:
                        staus.EsCancelable = "No cancelable";
                        break;
                    default:
                        break;
                }
                staus.AcuseXml = acuseXml;
                // ExtraValue holds the numeric state as a boxed int.
                staus.ExtraValue = estado;

                return staus;
            }
            catch (Exception ex)
            {
                throw new Exception($"ComercioDigitalCancelaCFDI33: {ex.Message}");
            }
        }

        #endregion

        #region PRIVATE METHODS INVOICEONE - CANCELACIÓN - CFDI

        /// <summary>
        /// Wraps one UUID in an array and returns the first status, or null when the list is empty.
        /// Errors from the list overload already carry the same prefix, so they reach the caller
        /// with it twice.
        /// </summary>
        public CfdiStatusInfo InvoiceOneCancelaCFDI(bool EnProduccion, string User, string Pass, string RFCEmisor, string RFCReceptor, double Total, string UUID, byte[] pfxFile, string pfxPassword, string motivo, string folioSustitucion)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(UUID))
                    throw (new Exception("No se ha indicado el UUID a cancelar."));

                string[] ListaUUIDs = { UUID };
                List<CfdiStatusInfo> StatusList = InvoiceOneCancelaCFDI(EnProduccion, User, Pass, RFCEmisor, RFCReceptor, Total, ListaUUIDs, pfxFile, pfxPassword, motivo, folioSustitucion);
                if (StatusList != null && StatusList.Count > 0)
                    return StatusList[0];

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneCancelaCFDI: {ex.Message}");
            }
        }

        /// <summary>
        /// Checks the input, removes duplicate UUIDs, sends the cancellation to the production or
        /// test method, and builds one status per cancelled-comprobante entry. The client is
        /// disposed in the finally block.
        /// </summary>
        private List<CfdiStatusInfo> InvoiceOneCancelaCFDI(bool EnProduccion, string User, string Pass, string RFCEmisor, string RFCReceptor, double Total, string[] ListaUUIDs, byte[] pfxFile, string pfxPassword, string motivo, string folioSustitucion)
        {
            CFDIInvoiceOneCancelacion.Cancelacion ia = null;
            try
            {
                //Validación de entrada
                if (string.IsNullOrWhiteSpace(RFCEmisor))
                    throw (new Exception("No se ha indicado el RFC del emisor."));

                if (string.IsNullOrWhiteSpace(RFCReceptor))
                    throw (new Exception("No se ha indicado el RFC del receptor."));

                if (pfxFile == null || pfxFile.Length == 0)
                    throw (new Exception("No se ha recibido el archivo PFX (Certificado)"));

                if (string.IsNullOrWhiteSpace(pfxPassword))
                    throw (new Exception("No se ha indicado la contraseña del archivo PFX (Certificado)"));

                // Duplicates are removed by exact, case-sensitive string comparison, and the first
                // occurrence keeps its position: "a","b","a" becomes "a","b".
                List<string> ListaUUIDFinal = new List<string>();
                foreach (string uuidItem in ListaUUIDs)
                {
                    if (!ListaUUIDFinal.Contains(uuidItem))
                        ListaUUIDFinal.Add(uuidItem);
                }
                ListaUUIDs = ListaUUIDFinal.ToArray();
                //Fin de validación de entrada

                CFDIInvoiceOneCancelacion.UUIDaCancelar[] ListaCFDICancelarArray1 = GetInvoiceOneCfdiToCancelArray(ListaUUIDs, motivo, folioSustitucion);
                ia = new CFDIInvoiceOneCancelacion.Cancelacion();

                //Recibe un emisor RFC, una lista de UUID a cancelar, usuario y contraseña
                //Regresa un objeto tipo CFDIInvoiceOneCancelacion.IOAcuseCancelacion
                CFDIInvoiceOneCancelacion.IOAcuseCancelacion resp;
                if (EnProduccion)
                    resp = ia.CancelaCFDIv4(User, Pass, RFCEmisor, ListaCFDICancelarArray1, Convert.ToBase64String(pfxFile), pfxPassword);
                else
                    resp = ia.TestCancelaCFDIv4(User, Pass, RFCEmisor, ListaCFDICancelarArray1, Convert.ToBase64String(pfxFile), pfxPassword);

                List<CfdiStatusInfo> statusList = new List<CfdiStatusInfo>();

                if (resp != null)
                {
                    foreach (CFDIInvoiceOneCancelacion.ComprobanteCancelado comprobanteCancelado in resp.ComprobantesCancelado)
                    {
                        CfdiStatusInfo staus = new CfdiStatusInfo();
                        staus.PAC = "InvoiceOne";
                        staus.Fecha = DateTime.Now;
                        staus.UUID = comprobanteCancelado.UUID.ToString();
                        staus.CodigoEstatus = comprobanteCancelado.Cancelado.ToString();

                        // Cancelado and PreviamenteCancelado both map to Estatus "Cancelado", and
                        // every other value maps to "Vigente".
                        switch (comprobanteCancelado.Cancelado)
                        {
                            case CFDIInvoiceOneCancelacion.EnumCancelado.Cancelado:
                            case CFDIInvoiceOneCancelacion.EnumCancelado.PreviamenteCancelado:
                                staus.Estatus = "Cancelado";
                                break;
                            default:
                                staus.Estatus = "Vigente";
                                break;
                        }

                        // Every status in the list gets the same acknowledgment XML from the
                        // single reply.
                        staus.AcuseXml = resp.XmlAcuse;
                        statusList.Add(staus);
                    }
                }
                return statusList;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneCancelaCFDI: {ex.Message}");
            }
            finally
            {
                if (ia != null)
                    ia.Dispose();
            }
        }

        /// <summary>
        /// Builds the request array. Motive "01" allows only one UUID, counted after duplicates are
        /// removed. The same motive and replacement folio are used for every UUID.
        /// </summary>
        private CFDIInvoiceOneCancelacion.UUIDaCancelar[] GetInvoiceOneCfdiToCancelArray(string[] ListaUUIDs, string motivo, string folioSustitucion)
        {
            //Validar que si viene el motivo 01, no mando mas de uno.
            if (motivo == "01" && ListaUUIDs.Length > 1)
                throw (new Exception("No se puede cancelar mas de una factura por el motivo [01] Comprobantes emitidos con errores con relación"));

            // An empty replacement folio is sent as null. Any other text must be a valid GUID or
            // the Guid constructor throws FormatException.
            Guid? folioSustitionGui;
            if (string.IsNullOrEmpty(folioSustitucion))
                folioSustitionGui = null;
            else
                folioSustitionGui = new Guid(folioSustitucion);

            // new Guid(uuid) throws FormatException on text that is not a GUID, which stops the
            // whole request.
            CFDIInvoiceOneCancelacion.UUIDaCancelar[] ListaCFDICancelarArray1 = ListaUUIDs.Select(uuid => new CFDIInvoiceOneCancelacion.UUIDaCancelar { UUID = new Guid(uuid), MotivoCancelacion = motivo, FolioSustitucion = folioSustitionGui }).ToArray();
            return ListaCFDICancelarArray1;
        }

        /// <summary>
        /// Shared body of the accept and reject calls. It checks the input, removes duplicates the
        /// same way as the cancel path, picks one of four client methods from AceptaCancelacion and
        /// EnProduccion, and maps each folio in the reply into a status.
        /// </summary>
        private List<CfdiStatusInfo> InvoiceOneRespuestaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDs, byte[] pfxFile, string pfxPassword, bool AceptaCancelacion)
        {
            //Declaraciones
            CFDIInvoiceOneConsultaSat.ConsultaSat ia = null;

            try
            {
                //Validación de entrada
                if (string.IsNullOrWhiteSpace(RFCReceptor))
                    throw (new Exception("No se ha recibido el RFC del receptor."));

                if (pfxFile == null || pfxFile.Length == 0)
                    throw (new Exception("No se ha recibido el archivo PFX (Certificado)"));

                if (string.IsNullOrWhiteSpace(pfxPassword))
                    throw (new Exception("No se ha recibido la contraseña del certificado."));

                if (ListaUUIDs == null || ListaUUIDs.Length == 0)
                    throw (new Exception("No se ha recibido ningún UUID para aceptar la cancelación"));

                List<string> ListaUUIDFinal = new List<string>();
                foreach (string uuidItem in ListaUUIDs)
                {
                    if (!ListaUUIDFinal.Contains(uuidItem))
                        ListaUUIDFinal.Add(uuidItem);
                }
                ListaUUIDs = ListaUUIDFinal.ToArray();
                //Fin de validación de entrada

                ia = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaCancelacionesPendientes resp = null;

                if (AceptaCancelacion)
                {
                    if (EnProduccion)
                        resp = ia.AceptaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    else
                        resp = ia.TestAceptaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                }
                else
                {
                    if (EnProduccion)
                        resp = ia.RechazaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                    else
                        resp = ia.TestRechazaCancelacionesPendientes(User, Pass, RFCReceptor, ListaUUIDs, Convert.ToBase64String(pfxFile), pfxPassword);
                }
                List<CfdiStatusInfo> statusList = new List<CfdiStatusInfo>();

                if (resp != null)
                {
                    // Fecha and CodigoEstatus come from the reply as a whole, so every folio in
                    // one call shares them; EstatusCancelacion holds each folio's own answer.
                    foreach (CFDIInvoiceOneConsultaSat.ProcesarRespuestaFolio item in resp.Folios)
                    {
                        CfdiStatusInfo staus = new CfdiStatusInfo();
                        staus.PAC = "InvoiceOne";
                        staus.Fecha = resp.Fecha;
                        staus.UUID = item.UUID;
                        staus.CodigoEstatus = resp.CodEstatus;
                        staus.EstatusCancelacion = item.Respuesta;
                        statusList.Add(staus);
                    }
                }
                return statusList;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneRespuestaCancelacion: {ex.Message}");
            }
            finally
            {
                if (ia != null)
                    ia.Dispose();
            }
        }

        /// <summary>
        /// Accepts pending cancellations; errors are prefixed with both method names.
        /// </summary>
        public List<CfdiStatusInfo> InvoiceOneAceptaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDsAceptados, byte[] pfxFile, string pfxPassword)
        {
            try
            {
                return InvoiceOneRespuestaCancelacion(EnProduccion, User, Pass, RFCReceptor, ListaUUIDsAceptados, pfxFile, pfxPassword, true);
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneAceptaCancelacion: {ex.Message}");
            }
        }

        /// <summary>
        /// Rejects pending cancellations; errors are prefixed with both method names.
        /// </summary>
        public List<CfdiStatusInfo> InvoiceOneRechazaCancelacion(bool EnProduccion, string User, string Pass, string RFCReceptor, string[] ListaUUIDsRechazados, byte[] pfxFile, string pfxPassword)
        {
            try
            {
                return InvoiceOneRespuestaCancelacion(EnProduccion, User, Pass, RFCReceptor, ListaUUIDsRechazados, pfxFile, pfxPassword, false);
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneRechazaCancelacion: {ex.Message}");
            }
        }

        /// <summary>
        /// Returns the UUIDs still waiting for an answer. It returns null when the client gives no
        /// reply and an empty list when the reply holds none, so callers can tell the two cases
        /// apart.
        /// </summary>
        public List<string> InvoiceOneCancelacionesPendientesPorResponder(bool EnProduccion, string User, string Pass, string RFC)
        {
            CFDIInvoiceOneConsultaSat.ConsultaSat ia = null;
            try
            {
                //Validación de entrada
                if (string.IsNullOrWhiteSpace(RFC))
                    throw (new Exception("No se ha recibido el RFC a consultar."));

                ia = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaConsultaCancelacionesPendientes resp = null;

                if (EnProduccion)
                    resp = ia.ConsultaCancelacionesPendientes(User, Pass, RFC);
                else
                    resp = ia.TestConsultaCancelacionesPendientes(User, Pass, RFC);

                List<string> ListOfString = null;
                if (resp != null)
                {
                    ListOfString = new List<string>();
                    foreach (string uuidPorResponder in resp.UUID)
                    {
                        ListOfString.Add(uuidPorResponder);
                    }
                }
                return ListOfString;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneCancelacionesPendientesPorResponder: {ex.Message}");
            }
            finally
            {
                if (ia != null)
                    ia.Dispose();
            }
        }

        #endregion

        #region PUBLIC EDICOM METHODS INVOICEONE - CANCELACION - CFDI

        /// <summary>
        /// Queries one CFDI's status and cancelability. It returns null when the client gives no
        /// reply. Total is sent with default ToString in the current culture.
        /// </summary>
        public CfdiStatusInfo InvoiceOneConsultaCFDI(bool EnProduccion, string User, string Pass, string UUID, string RFCEmisor, string RFCReceptor, double Total)
        {
            CFDIInvoiceOneConsultaSat.ConsultaSat ia = null;
            try
            {
                //Validación de entrada
                if (string.IsNullOrWhiteSpace(UUID))
                    throw (new Exception("No se ha recibido el UUID a consultar"));

                if (string.IsNullOrWhiteSpace(RFCEmisor))
                    throw (new Exception("No se ha recibido el RFC del emisor"));

                if (string.IsNullOrWhiteSpace(RFCReceptor))
                    throw (new Exception("No se ha recibido el RFC del receptor"));
                //Fin de validación de entrada
                ia = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaConsultaCFDI resp = null;
                if (EnProduccion)
                    resp = ia.ConsultaCFDI(User, Pass, UUID, RFCEmisor, RFCReceptor, Total.ToString());
                else
                    resp = ia.TestConsultaCFDI(User, Pass, UUID, RFCEmisor, RFCReceptor, Total.ToString());

                if (resp != null)
                {
                    CfdiStatusInfo staus = new CfdiStatusInfo();
                    staus.PAC = "InvoiceOne";
                    staus.Fecha = DateTime.Now;
                    staus.UUID = UUID;
                    staus.CodigoEstatus = resp.CodigoEstatus;
                    staus.Estatus = resp.Estado;
                    staus.EsCancelable = resp.EsCancelable;
                    staus.EstatusCancelacion = resp.EstatusCancelacion;

                    return staus;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneConsultaCFDI: {ex.Message}");
            }
            finally
            {
                if (ia != null)
                    ia.Dispose();
            }
        }

        /// <summary>
        /// Lists the CFDIs related to a UUID. Parents come first, marked "parent" in ExtraValue,
        /// and children follow, marked "child". Each entry carries the reply's Resultado as its
        /// status code. With no reply the list is empty, not null.
        /// </summary>
        public List<CfdiStatusInfo> InvoiceOneListaCFDIRelacionados(bool EnProduccion, string User, string Pass, string UUID, string RFCReceptor, byte[] pfxFile, string pfxPassword)
        {
            CFDIInvoiceOneConsultaSat.ConsultaSat ia = null;
            try
            {
                //Validación de entrada
                if (string.IsNullOrWhiteSpace(UUID))
                    throw (new Exception("No se ha recibido el UUID a consultar"));

                if (string.IsNullOrWhiteSpace(RFCReceptor))
                    throw (new Exception("No se ha recibido el RFC del receptor."));

                if (pfxFile == null || pfxFile.Length == 0)
                    throw (new Exception("No se ha recibido el archivo PFX (Certificado)"));

                if (string.IsNullOrWhiteSpace(pfxPassword))
                    throw (new Exception("No se ha recibido la contraseña del certificado."));
                //Fin de validación de entrada

                ia = new CFDIInvoiceOneConsultaSat.ConsultaSat();
                CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionados resp = null;
                if (EnProduccion)
                    resp = ia.ListaCFDIRelacionados(User, Pass, UUID, RFCReceptor, Convert.ToBase64String(pfxFile), pfxPassword);
                else
                    resp = ia.TestListaCFDIRelacionados(User, Pass, UUID, RFCReceptor, Convert.ToBase64String(pfxFile), pfxPassword);

                //Un hashtable por un lado para almacenar el UUID y si es padre o hijo
                Hashtable uuidsHash = null;
                // Hashtable.Add throws ArgumentException for a UUID that appears twice across both
                // lists, and the catch reports it as an InvoiceOneListaCFDIRelacionados error.
                if (resp != null)
                {
                    uuidsHash = new Hashtable();
                    if (resp.UuidsRelacionadosPadres != null)
                    {
                        if (resp.UuidsRelacionadosPadres.Length > 0)
                        {
                            foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuidItem in resp.UuidsRelacionadosPadres)
                            {
                                uuidsHash.Add(uuidItem.UUID, string.Format("P;{0};{1}", uuidItem.RFCEmisor, uuidItem.RFCReceptor));
                            }
                        }
                    }
                    if (resp.UuidsRelacionadosHijos != null)
                    {
                        if (resp.UuidsRelacionadosHijos.Length > 0)
                        {
                            foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID uuidItem in resp.UuidsRelacionadosHijos)
                            {
                                uuidsHash.Add(uuidItem.UUID, string.Format("C;{0};{1}", uuidItem.RFCEmisor, uuidItem.RFCReceptor));
                            }
                        }
                    }
                }

                // Entries keep the order of the reply: every parent, then every child.
                List<CfdiStatusInfo> listaStatusCfdiRelacionados = new List<CfdiStatusInfo>();

                if (resp != null)
                {
                    if (resp.UuidsRelacionadosPadres != null && resp.UuidsRelacionadosPadres.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID cfdiRelacionado in resp.UuidsRelacionadosPadres)
                        {
                            CfdiStatusInfo staus = new CfdiStatusInfo();
                            staus.PAC = "InvoiceOne";
                            staus.Fecha = DateTime.Now;
                            staus.UUID = cfdiRelacionado.UUID;
                            staus.RfcEmisor = cfdiRelacionado.RFCEmisor;
                            staus.RfcReceptor = cfdiRelacionado.RFCReceptor;
                            staus.CodigoEstatus = resp.Resultado;
                            staus.ExtraValue = "parent";

                            listaStatusCfdiRelacionados.Add(staus);
                        }
                    }
                    if (resp.UuidsRelacionadosHijos != null && resp.UuidsRelacionadosHijos.Length > 0)
                    {
                        foreach (CFDIInvoiceOneConsultaSat.RespuestaListaCFDIRelacionadosUUID cfdiRelacionado in resp.UuidsRelacionadosHijos)
                        {
                            CfdiStatusInfo staus = new CfdiStatusInfo();
                            staus.PAC = "InvoiceOne";
                            staus.Fecha = DateTime.Now;
                            staus.UUID = cfdiRelacionado.UUID;
                            staus.RfcEmisor = cfdiRelacionado.RFCEmisor;
                            staus.RfcReceptor = cfdiRelacionado.RFCReceptor;
                            staus.CodigoEstatus = resp.Resultado;
                            staus.ExtraValue = "child";
                            listaStatusCfdiRelacionados.Add(staus);
                        }
                    }
                }
                return listaStatusCfdiRelacionados;
            }
            catch (Exception ex)
            {
                throw new Exception($"InvoiceOneListaCFDIRelacionados: {ex.Message}");
            }
            finally
            {
                if (ia != null)
                    ia.Dispose();
            }
        }
        #endregion

        #region PUBLIC EDICOM METHODS

        /// <summary>
        /// Checks the arguments, cancels through CFDiService, and copies the query fields of the
        /// reply into a status. The test flag sent is the opposite of EnProduccion. The client is
        /// disposed in the finally block.
        /// </summary>
        public CfdiStatusInfo EdicomCancelaCFDI(bool EnProduccion, string User, string Pass, string RfcEmisor, string RfcReceptor, string UUID, double Total, byte[] PfxFile, string PfxPassword, string motivo, string folioSustitucion)
        {
            CFDiService PAC = null;
            try
            {
                //Validaciones
                if (string.IsNullOrEmpty(User))
                    throw (new Exception("Falta definir al usuario para la conexión con el PAC."));

                if (string.IsNullOrEmpty(Pass))
                    throw (new Exception("Falta definir la contraseña para la conexión con el PAC."));

                if (string.IsNullOrEmpty(RfcEmisor))
                    throw (new Exception("No se ha definido el RFC del emisor."));

                if (string.IsNullOrEmpty(RfcReceptor))
                    throw (new Exception("No se ha definido el RFC del receptor."));

                if (string.IsNullOrEmpty(UUID))
                    throw (new Exception("No se ha definido el UUID"));

                if (PfxFile == null || PfxFile.Length == 0)
                    throw (new Exception("No se encontr{o el certificado Pfx"));

                if (string.IsNullOrEmpty(PfxPassword))
                    throw (new Exception("No se encontró la contraseña del certificado Pfx"));
                //Fin de validaciones

                PAC = new CFDiService();

                CancelData cancdata = PAC.cancelCFDiAsync(User, Pass, RfcEmisor, RfcReceptor, UUID, Total, PfxFile, PfxPassword, motivo, folioSustitucion, !EnProduccion);
                //Llenar la respuesta
                CfdiStatusInfo staus = new CfdiStatusInfo();
                staus.PAC = "Edicom";
                staus.Fecha = DateTime.Now;
                staus.UUID = cancdata.uuid;
                staus.RfcEmisor = cancdata.rfcE;
                staus.RfcReceptor = RfcReceptor;
                staus.CodigoEstatus = cancdata.cancelQueryData.statusCode;
                staus.Estatus = cancdata.cancelQueryData.status;
                staus.EsCancelable = cancdata.cancelQueryData.isCancelable;
                staus.EstatusCancelacion = cancdata.cancelQueryData.cancelStatus;

                // The acknowledgment arrives as Base64 and is decoded as UTF-8 here, unlike the
                // older overload, which decodes it as ASCII.
                if (!string.IsNullOrWhiteSpace(cancdata.ack))
                {
                    byte[] xml = Convert.FromBase64String(cancdata.ack);
                    UTF8Encoding enc = new UTF8Encoding();
                    staus.AcuseXml = enc.GetString(xml);
                }
                else
                    staus.AcuseXml = string.Empty;
                //Fin de Llenar la respuesta
                return staus;
            }
            catch (Exception ex)
            {
                throw new Exception($"EdicomCancelaCFDI: {ex.Message}");
            }
            finally
            {
                if (PAC != null)
                    PAC.Dispose();
            }
        }

        /// <summary>
        /// Queries a CFDI's status through CFDiService and returns the reply's status fields
        /// together with the identifiers that were passed in.
        /// </summary>
        public CfdiStatusInfo EdicomConsultaCFDI(bool EnProduccion, string User, string Password, string RfcEmisor, string RfcReceptor, string UUID, double Total)
        {
            CFDiService PAC = null;
            try
            {
                //Validaciones
                if (string.IsNullOrEmpty(User))
                    throw (new Exception("Falta definir al usuario para la conexión con el PAC."));

                if (string.IsNullOrEmpty(Password))
                    throw (new Exception("Falta definir la contraseña para la conexión con el PAC."));

                if (string.IsNullOrEmpty(RfcEmisor))
                    throw (new Exception("No se ha definido el RFC del emisor."));

                if (string.IsNullOrEmpty(RfcReceptor))
                    throw (new Exception("No se ha definido el RFC del receptor."));

                if (string.IsNullOrEmpty(RfcReceptor))
                    throw (new Exception("No se ha definido el UUID"));
                //Fin de Validaciones
                PAC = new CFDiService();
                CancelQueryData Resp;
                Resp = PAC.getCFDiStatus(User, Password, RfcEmisor, RfcReceptor, UUID, Total, !EnProduccion);
                CfdiStatusInfo staus = new CfdiStatusInfo();
                staus.PAC = "Edicom";
                staus.Fecha = DateTime.Now;
                staus.UUID = UUID;
                staus.RfcEmisor = RfcEmisor;
                staus.RfcReceptor = RfcReceptor;
                staus.CodigoEstatus = Resp.statusCode;
                staus.Estatus = Resp.status;
                staus.EsCancelable = Resp.isCancelable;
                staus.EstatusCancelacion = Resp.cancelStatus;
                return staus;
            }
            catch (Exception ex)
            {
                throw new Exception($"EdicomConsultaCFDI: {ex.Message}");
            }
            finally
            {
                if (PAC != null)
                    PAC.Dispose();
            }
        }

        /// <summary>
        /// Fetches the acknowledgment for one UUID and returns it as UTF-8 text, or "" when no
        /// bytes come back.
        /// </summary>
        public string EdicomAcuse(string User, string Password, string UUID)
        {
            CFDiService PAC = null;
            try
            {
                //Validaciones
                if (string.IsNullOrEmpty(User))
                    throw (new Exception("Falta definir al usuario para la conexión con el PAC."));

                if (string.IsNullOrEmpty(Password))
                    throw (new Exception("Falta definir la contraseña para la conexión con el PAC."));

                if (string.IsNullOrEmpty(UUID))
                    throw (new Exception("No se ha definido el UUID"));
                //Fin de Validaciones
                PAC = new CFDiService();
                byte[] AcuseXml = PAC.getCfdiAck(User, Password, new string[] { UUID });
                if (AcuseXml != null && AcuseXml.Length > 0)
                    return System.Text.Encoding.UTF8.GetString(AcuseXml);
                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception($"EdicomAcuse: {ex.Message}");
            }
            finally
            {
                if (PAC != null)
                    PAC.Dispose();
            }
        }
        #endregion


        /// <summary>
        /// Common result of the newer cancellation and query methods. Fecha is local time at the
        /// moment the object is built, except in the accept and reject replies, where it comes from
        /// the service. Fields a method does not fill stay null.
        /// </summary>
        public class CfdiStatusInfo
        {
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
            /// Holds the numeric state as an int for the ComercioDigitalCancelaCFDI33 result, and
            /// "parent" or "child" for related-CFDI entries.
            /// </summary>
            public object ExtraValue { get; set; }
        }
    }
}
