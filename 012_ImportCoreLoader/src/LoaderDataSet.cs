/*
 * Reads the payments complement of a parsed CFDI 4.0 document and flattens it into rows of the
 * loader's in-memory DataSet. One method walks the complement's XML elements and fills five tables
 * in parent-to-child order: payment totals, each Pago, its related documents, and withholding and
 * transfer tax rows at both document and payment level. Each child row stores its parent's
 * generated key in OperacionId, so a parent's key is fixed before its children are built. The
 * first Pago updates the last gMaestra row, and each later Pago is handed to InsertGenericDOC as
 * an extra entry.
 */
using CFDlibSerializer.Entities.Cfd40;
using System;
using System.Data;
using System.Linq;
using System.Xml;

namespace ImportCore.Loader
{
    public partial class LoaderDataSet
    {
        /// <summary>
        /// Expects gMaestra to already hold the header row for this voucher. IdgMaestra is used
        /// both as the OperacionId of the totals rows and, minus one, as the zero-based row index
        /// from which the voucher UUID is read, so IdgMaestra 5 reads row 4. IdComprobante is only
        /// passed on, by reference, to InsertGenericDOC. Nothing is returned; all output is rows
        /// appended to the data tables.
        /// </summary>
        private void Load_ComplementosPagos40(Comprobante Comprobante40, int IdgMaestra, int IdComprobante)
        {
            try
            {
                // A null or empty extension array skips the whole method and adds no rows.
                // Complemento itself is dereferenced here, so a null Complemento throws and
                // surfaces through the catch below.
                if (Comprobante40.Complemento.Any != null && Comprobante40.Complemento.Any.Length != 0)
                {
                    string Prefijo = "";
                    string lsVersionPagos = "pago20";
                    // Each element of the array is cast to XmlElement as the loop runs; other
                    // complements sharing the array are told apart only by the prefix test below.
                    foreach (XmlElement lxPago in Comprobante40.Complemento.Any)
                    {
                        Prefijo = lxPago.Prefix;
                        // Contains passes when the element's prefix is a substring of
                        // lsVersionPagos: "pago20" passes, and so does an element with no prefix,
                        // since every string contains the empty string.
                        if (lsVersionPagos.Contains(Prefijo))
                        {
                            // The prefix is turned into the tag prefix used for every lookup
                            // below: "pago20" becomes "pago20:", so tags are matched as qualified
                            // names such as "pago20:Pago", while an unprefixed element matches
                            // bare names.
                            if (Prefijo != "")
                            {
                                Prefijo += ":";
                            }
                            else
                            {
                                Prefijo = "";
                            }

                            XmlNodeList lxTotales = null;
                            // GetElementsByTagName searches all descendants of the complement
                            // element by qualified name, so each Totales element found at any
                            // depth yields one totals row.
                            lxTotales = lxPago.GetElementsByTagName(Prefijo + "Totales");
                            if (lxTotales.Count == 0)
                            {
                                lxTotales = lxPago.GetElementsByTagName(Prefijo + "Totales");
                            }
                            // Local copies let InsertGenericDOC update them by reference without
                            // touching the parameters; because they live outside the Pago loop, a
                            // value changed by one call carries into the next Pago.
                            int ldgMaestra = IdgMaestra;
                            int ldgOrigenAlta = IdComprobante;
                            // ldocRelacionado counts the Pago elements already handled in this
                            // complement element; 0 marks the first Pago, which is treated
                            // differently below.
                            short ldocRelacionado = 0;
                            foreach (XmlNode lxNode in lxTotales)
                            {
                                // Keys are the table's row count plus one, read before the row is
                                // added: a table holding 3 rows gives the new row CVE_ENC and
                                // NUM_DOC 4. This gives sequential 1-based keys only while rows
                                // are appended and never removed.
                                int nLineas = data.Tables["ComplementosPagosTotales"].Rows.Count;
                                DataRow lxTable = data.Tables["ComplementosPagosTotales"].NewRow();
                                lxTable["CVE_ENC"] = nLineas + 1;
                                // The audit and bookkeeping columns get the same fixed defaults in
                                // every table filled here: creation time now, the configured
                                // loader user, nulls for change tracking, zero parent links and
                                // CONT_ENC 1.
                                lxTable["CVE_BLOQ"] = DBNull.Value;
                                lxTable["NUM_DOC"] = nLineas + 1;
                                // DateTime.Now is read separately for each row, so rows of one run
                                // can differ in FHA_ALTA.
                                lxTable["FHA_ALTA"] = DateTime.Now;
                                lxTable["FHA_CAMBIO"] = DBNull.Value;
                                lxTable["USUARIO"] = LoaderSettings.User;
                                lxTable["ULTIMOUSR"] = DBNull.Value;
                                lxTable["ACTUALIZADO"] = DBNull.Value;
                                lxTable["NUMDOCPADRE"] = 0;
                                lxTable["BLQPADRE"] = 0;
                                lxTable["CONT_ENC"] = 1;
                                // Totals rows link to the gMaestra id passed in; they are built
                                // before any Pago is processed, so InsertGenericDOC has not yet
                                // had a chance to change ldgMaestra.
                                lxTable["OperacionId"] = ldgMaestra;

                                foreach (XmlAttribute lxAttr in lxNode.Attributes)
                                {
                                    // Attribute names are lower-cased before the switch, so
                                    // matching ignores case; attributes not listed are dropped and
                                    // their columns stay unset. Values are assigned as strings,
                                    // leaving any conversion to the column types of the table.
                                    string Name = lxAttr.Name.ToLower();
                                    switch (Name)
                                    {
                                        case "totalretencionesiva":
                                            lxTable["TotalRetencionesIVA"] = lxAttr.Value;
                                            break;

                                        case "totalretencionesisr":
                                            lxTable["TotalRetencionesISR"] = lxAttr.Value;
                                            break;

                                        case "totalretencionesieps":
                                            lxTable["TotalRetencionesIEPS"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosbaseiva16":
                                            lxTable["TotalTrasladosBaseIVA16"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosimpuestoiva16":
                                            lxTable["TotalTrasladosImpuestoIVA16"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosbaseiva8":
                                            lxTable["TotalTrasladosBaseIVA8"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosimpuestoiva8":
                                            lxTable["TotalTrasladosImpuestoIVA8"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosbaseiva0":
                                            lxTable["TotalTrasladosBaseIVA0"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosimpuestoiva0":
                                            lxTable["TotalTrasladosImpuestoIVA0"] = lxAttr.Value;
                                            break;

                                        case "totaltrasladosbaseivaexento":
                                            lxTable["TotalTrasladosBaseIVAExento"] = lxAttr.Value;
                                            break;

                                        case "montototalpagos":
                                            lxTable["MontoTotalPagos"] = lxAttr.Value;
                                            break;
                                    }
                                }
                                // The row joins its table only here, so the next row's row-count
                                // key already counts it.
                                lxTable.Table.Rows.Add(lxTable);
                            }
                            XmlNodeList lxPagos = null;
                            // Qualified names must match exactly, so this finds Pago elements and
                            // not the enclosing Pagos element; each Pago at any depth is processed
                            // in document order.
                            lxPagos = lxPago.GetElementsByTagName(Prefijo + "Pago");
                            if (lxPagos.Count == 0)
                            {
                                lxPagos = lxPago.GetElementsByTagName(Prefijo + "Pago");
                            }
                            // The voucher UUID is read once, from row IdgMaestra - 1 of gMaestra,
                            // and reused for the serie-folio of every extra Pago entry; an
                            // IdgMaestra below 1 or past the row count throws here, even when no
                            // Pago follows.
                            string lsUUIDFactura = data.Tables["gMaestra"].Rows[IdgMaestra - 1]["UUID"].ToString();

                            foreach (XmlNode lxNode in lxPagos)
                            {
                                // ldgPago is fixed before the row is added, equals this row's
                                // CVE_ENC, and becomes the OperacionId of the related-document
                                // rows and payment-level tax rows built under this Pago.
                                int ldgPago = data.Tables["ComplementosPagosPago"].Rows.Count + 1;

                                DataRow lxTable = data.Tables["ComplementosPagosPago"].NewRow();
                                lxTable["CVE_ENC"] = ldgPago;
                                lxTable["CVE_BLOQ"] = DBNull.Value;
                                lxTable["NUM_DOC"] = ldgPago;
                                lxTable["FHA_ALTA"] = DateTime.Now;
                                lxTable["FHA_CAMBIO"] = DBNull.Value;
                                lxTable["USUARIO"] = LoaderSettings.User;
                                lxTable["ULTIMOUSR"] = DBNull.Value;
                                lxTable["ACTUALIZADO"] = DBNull.Value;
                                lxTable["NUMDOCPADRE"] = 0;
                                lxTable["BLQPADRE"] = 0;
                                lxTable["CONT_ENC"] = 1;
                                // Version is a constant for every Pago row; no attribute case
                                // below sets it.
                                lxTable["Version"] = "2.0";

                                foreach (XmlAttribute lxAttr in lxNode.Attributes)
                                {
                                    string Name = lxAttr.Name.ToLower();
                                    switch (Name)
                                    {
                                        case "fechapago":
                                            // FechaPago and Monto stay as raw attribute text in
                                            // the row until the branch below reads them back.
                                            lxTable["FechaPago"] = lxAttr.Value;
                                            break;

                                        case "formadepagop":
                                            lxTable["FormaDePagoP"] = lxAttr.Value;
                                            break;

                                        case "monedap":
                                            lxTable["MonedaP"] = lxAttr.Value;
                                            break;

                                        case "tipocambiop":
                                            lxTable["TipoCambioP"] = lxAttr.Value;
                                            break;

                                        case "monto":
                                            lxTable["Monto"] = lxAttr.Value;
                                            break;

                                        case "numoperacion":
                                            lxTable["NumOperacion"] = lxAttr.Value;
                                            break;

                                        case "rfcemisorctaord":
                                            lxTable["RfcEmisorCtaOrd"] = lxAttr.Value;
                                            break;

                                        case "nombancoordext":
                                            lxTable["NomBancoOrdExt"] = lxAttr.Value;
                                            break;

                                        case "ctaordenante":
                                            lxTable["CtaOrdenante"] = lxAttr.Value;
                                            break;

                                        case "rfcemisorctaben":
                                            lxTable["RfcEmisorCtaBen"] = lxAttr.Value;
                                            break;

                                        case "ctabeneficiario":
                                            lxTable["CtaBeneficiario"] = lxAttr.Value;
                                            break;

                                        case "tipocadpago":
                                            lxTable["TipoCadPago"] = lxAttr.Value;
                                            break;

                                        case "certpago":
                                            lxTable["CertPago"] = lxAttr.Value;
                                            break;

                                        case "cadpago":
                                            lxTable["CadPago"] = lxAttr.Value;
                                            break;

                                        case "sellopago":
                                            lxTable["SelloPago"] = lxAttr.Value;
                                            break;
                                    }
                                }
                                // Only the first Pago of the complement element is merged into the
                                // header: its FechaPago and Monto, as stored in the row, are
                                // copied into the last row of gMaestra (Rows.Count - 1).
                                if (ldocRelacionado == 0)
                                {
                                    data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = lxTable["FechaPago"];
                                    data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = lxTable["Monto"];
                                }
                                else
                                {
                                    // Every later Pago becomes its own entry through
                                    // InsertGenericDOC, so its date and amount must convert to
                                    // DateTime and decimal; string values are parsed with the
                                    // current culture and anything that cannot be converted throws
                                    // out through the catch below.
                                    DateTime lfechaPago = Convert.ToDateTime(lxTable["FechaPago"]);
                                    Decimal lmonto = Convert.ToDecimal(lxTable["Monto"]);
                                    // The serie-folio joins the voucher UUID and the Pago's
                                    // position: with UUID "U", the second Pago (ldocRelacionado 1)
                                    // gets "U-1" and the third "U-2", giving each extra entry a
                                    // distinct value within the voucher.
                                    string lserieFolio = string.Format("{0}-{1}", lsUUIDFactura, ldocRelacionado);

                                    // ldgMaestra and ldgOrigenAlta are passed by reference, so
                                    // whatever values the call leaves in them are used for this
                                    // Pago row's OperacionId and for the next call. Apart from the
                                    // UUID, serie-folio, date, amount and version "2.0", every
                                    // argument is a fixed literal.
                                    InsertGenericDOC(ref ldgMaestra, ref ldgOrigenAlta, lsUUIDFactura,
                                        lserieFolio, false,
                                        0d,
                                        0d, 0d, "", "", true, lfechaPago,
                                        lmonto,
                                        "2.0",
                                        "", ""
                                    );
                                }
                                // Set only after the branch above so that, for later Pagos,
                                // OperacionId reflects any change InsertGenericDOC made to
                                // ldgMaestra; for the first Pago it is still IdgMaestra.
                                lxTable["OperacionId"] = ldgMaestra;
                                // The Pago row is appended before its children are read, so it
                                // already exists when rows carrying ldgPago are added.
                                lxTable.Table.Rows.Add(lxTable);

                                // Only direct children of the Pago are examined, by exact
                                // qualified name; DoctoRelacionado and ImpuestosP are handled and
                                // any other child is skipped.
                                foreach (XmlNode lxRelacionado in lxNode.ChildNodes)
                                {
                                    // Names are compared using the prefix built above, so a child
                                    // written with another prefix is ignored.
                                    if (lxRelacionado.Name == Prefijo + "DoctoRelacionado")
                                    {
                                        // ldgdocRelacionado becomes the parent key for this
                                        // document's own tax rows.
                                        int ldgdocRelacionado = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;

                                        DataRow lxTable2 = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();
                                        lxTable2["CVE_ENC"] = ldgdocRelacionado;
                                        lxTable2["CVE_BLOQ"] = DBNull.Value;
                                        lxTable2["NUM_DOC"] = ldgdocRelacionado;
                                        lxTable2["FHA_ALTA"] = DateTime.Now;
                                        lxTable2["FHA_CAMBIO"] = DBNull.Value;
                                        lxTable2["USUARIO"] = LoaderSettings.User;
                                        lxTable2["ULTIMOUSR"] = DBNull.Value;
                                        lxTable2["ACTUALIZADO"] = DBNull.Value;
                                        lxTable2["NUMDOCPADRE"] = 0;
                                        lxTable2["BLQPADRE"] = 0;
                                        lxTable2["CONT_ENC"] = 1;
                                        // Related documents point at their Pago through ldgPago,
                                        // not at the gMaestra id.
                                        lxTable2["OperacionId"] = ldgPago;

                                        foreach (XmlAttribute lxAttr in lxRelacionado.Attributes)
                                        {
                                            var Name = lxAttr.Name.ToLower();
                                            switch (Name)
                                            {
                                                case "iddocumento":
                                                    // IdDocumento is trimmed of surrounding whitespace;
                                                    // the other values are stored as given.
                                                    lxTable2["IdDocumento"] = Convert.ToString(lxAttr.Value).Trim();
                                                    break;

                                                case "serie":
                                                    lxTable2["Serie"] = lxAttr.Value;
                                                    break;

                                                case "folio":
                                                    lxTable2["Folio"] = lxAttr.Value;
                                                    break;

                                                case "monedadr":
                                                    lxTable2["MonedaDR"] = lxAttr.Value;
                                                    break;

                                                case "equivalenciadr":
                                                    // The EquivalenciaDR attribute is stored in the
                                                    // TipoCambioDR column.
                                                    lxTable2["TipoCambioDR"] = lxAttr.Value;
                                                    break;

                                                case "numparcialidad":
                                                    lxTable2["NumParcialidad"] = lxAttr.Value;
                                                    break;

                                                case "impsaldoant":
                                                    lxTable2["ImpSaldoAnt"] = lxAttr.Value;
                                                    break;

                                                case "imppagado":
                                                    lxTable2["ImpPagado"] = lxAttr.Value;
                                                    break;

                                                case "impsaldoinsoluto":
                                                    lxTable2["ImpSaldoInsoluto"] = lxAttr.Value;
                                                    break;

                                                case "objetoimpdr":
                                                    lxTable2["ObjetoImpDR"] = lxAttr.Value;
                                                    break;
                                            }
                                        }
                                        // Added before its taxes are read; its tax rows reference
                                        // it through ldgdocRelacionado.
                                        lxTable2.Table.Rows.Add(lxTable2);

                                        foreach (XmlNode lxRetTras in lxRelacionado.ChildNodes)
                                        {
                                            // Document-level taxes sit two levels down,
                                            // ImpuestosDR then RetencionesDR or TrasladosDR; an
                                            // ImpuestosDR without children is skipped by the
                                            // HasChildNodes test.
                                            if (lxRetTras.Name == Prefijo + "ImpuestosDR" && lxRetTras.HasChildNodes)
                                            {
                                                foreach (XmlNode lxRetenciones in lxRetTras.ChildNodes)
                                                {
                                                    if (lxRetenciones.Name == Prefijo + "RetencionesDR" && lxRetenciones.HasChildNodes)
                                                    {
                                                        // Every child node of RetencionesDR becomes a
                                                        // withholding row without a name check, so each
                                                        // child there, whatever its name, produces one row.
                                                        foreach (XmlNode lxRetencion in lxRetenciones.ChildNodes)
                                                        {
                                                            int ldgRetencion = data.Tables["ComplementosPagosRetencion"].Rows.Count;

                                                            DataRow lxTable3 = data.Tables["ComplementosPagosRetencion"].NewRow();
                                                            lxTable3["CVE_ENC"] = ldgRetencion + 1;
                                                            lxTable3["CVE_BLOQ"] = DBNull.Value;
                                                            lxTable3["NUM_DOC"] = ldgRetencion + 1;
                                                            lxTable3["FHA_ALTA"] = DateTime.Now;
                                                            lxTable3["FHA_CAMBIO"] = DBNull.Value;
                                                            lxTable3["USUARIO"] = LoaderSettings.User;
                                                            lxTable3["ULTIMOUSR"] = DBNull.Value;
                                                            lxTable3["ACTUALIZADO"] = DBNull.Value;
                                                            lxTable3["NUMDOCPADRE"] = 0;
                                                            lxTable3["BLQPADRE"] = 0;
                                                            lxTable3["CONT_ENC"] = 1;
                                                            lxTable3["OperacionId"] = ldgdocRelacionado;
                                                            // Withholding rows from both levels share
                                                            // ComplementosPagosRetencion and one key sequence;
                                                            // the Retencion marker tells what OperacionId refers
                                                            // to: "DR" for a related-document key, "P" for a
                                                            // Pago key.
                                                            lxTable3["Retencion"] = "DR";

                                                            foreach (XmlAttribute lxAttr in lxRetencion.Attributes)
                                                            {
                                                                var Name = lxAttr.Name.ToLower();
                                                                // The DR tax attributes fill the same Base,
                                                                // Impuesto, TipoFactor, TasaOCuota and Importe
                                                                // columns used by payment-level rows, with the DR
                                                                // suffix dropped; here the Impuesto code is stored
                                                                // as written, while payment-level rows translate it.
                                                                switch (Name)
                                                                {
                                                                    case "basedr":
                                                                        lxTable3["Base"] = lxAttr.Value;
                                                                        break;

                                                                    case "impuestodr":
                                                                        lxTable3["Impuesto"] = lxAttr.Value;
                                                                        break;

                                                                    case "tipofactordr":
                                                                        lxTable3["TipoFactor"] = lxAttr.Value;
                                                                        break;

                                                                    case "tasaocuotadr":
                                                                        lxTable3["TasaOCuota"] = lxAttr.Value;
                                                                        break;

                                                                    case "importedr":
                                                                        lxTable3["Importe"] = lxAttr.Value;
                                                                        break;
                                                                }
                                                            }
                                                            lxTable3.Table.Rows.Add(lxTable3);
                                                        }
                                                    }
                                                    // Tested independently of the RetencionesDR check,
                                                    // so both blocks under one ImpuestosDR are handled,
                                                    // in document order.
                                                    if (lxRetenciones.Name == Prefijo + "TrasladosDR" && lxRetenciones.HasChildNodes)
                                                    {
                                                        // As with withholdings, every child node of
                                                        // TrasladosDR yields a row without a name check.
                                                        foreach (XmlNode lxTraslado in lxRetenciones.ChildNodes)
                                                        {
                                                            int ldgRetencion = data.Tables["ComplementosPagosTraslado"].Rows.Count;

                                                            DataRow lxTable3 = data.Tables["ComplementosPagosTraslado"].NewRow();
                                                            lxTable3["CVE_ENC"] = ldgRetencion + 1;
                                                            lxTable3["CVE_BLOQ"] = DBNull.Value;
                                                            lxTable3["NUM_DOC"] = ldgRetencion + 1;
                                                            lxTable3["FHA_ALTA"] = DateTime.Now;
                                                            lxTable3["FHA_CAMBIO"] = DBNull.Value;
                                                            lxTable3["USUARIO"] = LoaderSettings.User;
                                                            lxTable3["ULTIMOUSR"] = DBNull.Value;
                                                            lxTable3["ACTUALIZADO"] = DBNull.Value;
                                                            lxTable3["NUMDOCPADRE"] = 0;
                                                            lxTable3["BLQPADRE"] = 0;
                                                            lxTable3["CONT_ENC"] = 1;
                                                            lxTable3["OperacionId"] = ldgdocRelacionado;
                                                            // Transfer rows follow the same scheme in
                                                            // ComplementosPagosTraslado, with Traslado "DR"
                                                            // marking a related-document parent and "P" a Pago
                                                            // parent.
                                                            lxTable3["Traslado"] = "DR";

                                                            foreach (XmlAttribute lxAttr in lxTraslado.Attributes)
                                                            {
                                                                var Name = lxAttr.Name.ToLower();
                                                                switch (Name)
                                                                {
                                                                    case "basedr":
                                                                        lxTable3["Base"] = lxAttr.Value;
                                                                        break;

                                                                    case "impuestodr":
                                                                        lxTable3["Impuesto"] = lxAttr.Value;
                                                                        break;

                                                                    case "tipofactordr":
                                                                        lxTable3["TipoFactor"] = lxAttr.Value;
                                                                        break;

                                                                    case "tasaocuotadr":
                                                                        lxTable3["TasaOCuota"] = lxAttr.Value;
                                                                        break;

                                                                    case "importedr":
                                                                        lxTable3["Importe"] = lxAttr.Value;
                                                                        break;
                                                                }
                                                            }
                                                            lxTable3.Table.Rows.Add(lxTable3);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    // Payment-level taxes come from ImpuestosP, a direct child of
                                    // the Pago; their rows use ldgPago as parent key and carry the
                                    // "P" marker.
                                    if (lxRelacionado.Name == Prefijo + "ImpuestosP" && lxRelacionado.HasChildNodes)
                                    {
                                        foreach (XmlNode lxRetTras in lxRelacionado.ChildNodes)
                                        {
                                            if (lxRetTras.Name == Prefijo + "RetencionesP" && lxRetTras.HasChildNodes)
                                            {
                                                // Each child node of RetencionesP yields a row
                                                // without a name check.
                                                foreach (XmlNode lxRetencion in lxRetTras.ChildNodes)
                                                {
                                                    int ldgPagoRet = data.Tables["ComplementosPagosRetencion"].Rows.Count;

                                                    DataRow lxTable3 = data.Tables["ComplementosPagosRetencion"].NewRow();
                                                    lxTable3["CVE_ENC"] = ldgPagoRet + 1;
                                                    lxTable3["CVE_BLOQ"] = DBNull.Value;
                                                    lxTable3["NUM_DOC"] = ldgPagoRet + 1;
                                                    lxTable3["FHA_ALTA"] = DateTime.Now;
                                                    lxTable3["FHA_CAMBIO"] = DBNull.Value;
                                                    lxTable3["USUARIO"] = LoaderSettings.User;
                                                    lxTable3["ULTIMOUSR"] = DBNull.Value;
                                                    lxTable3["ACTUALIZADO"] = DBNull.Value;
                                                    lxTable3["NUMDOCPADRE"] = 0;
                                                    lxTable3["BLQPADRE"] = 0;
                                                    lxTable3["CONT_ENC"] = 1;
                                                    lxTable3["OperacionId"] = ldgPago;
                                                    lxTable3["Retencion"] = "P";

                                                    foreach (XmlAttribute lxAttr in lxRetencion.Attributes)
                                                    {
                                                        var Name = lxAttr.Name.ToLower();
                                                        switch (Name)
                                                        {
                                                            case "impuestop":
                                                                // Name is reused to hold the attribute value. The
                                                                // ImpuestoP code is translated to a tax name: "001"
                                                                // becomes "ISR", "002" "IVA", "003" "IEPS"; any
                                                                // other code leaves Impuesto unset, so the raw code
                                                                // is not stored at this level.
                                                                Name = lxAttr.Value.ToString();
                                                                switch (Name)
                                                                {
                                                                    case "001":
                                                                        lxTable3["Impuesto"] = "ISR";
                                                                        break;

                                                                    case "002":
                                                                        lxTable3["Impuesto"] = "IVA";
                                                                        break;

                                                                    case "003":
                                                                        lxTable3["Impuesto"] = "IEPS";
                                                                        break;
                                                                }
                                                                break;

                                                            case "importep":
                                                                // Only the tax code and amount are read for
                                                                // payment-level withholdings; other attributes are
                                                                // dropped.
                                                                lxTable3["Importe"] = lxAttr.Value;
                                                                break;
                                                        }
                                                    }
                                                    lxTable3.Table.Rows.Add(lxTable3);
                                                }
                                            }
                                            if (lxRetTras.Name == Prefijo + "TrasladosP" && lxRetTras.HasChildNodes)
                                            {
                                                foreach (XmlNode lxTraslado in lxRetTras.ChildNodes)
                                                {
                                                    // Unlike the withholding branches, a transfer child
                                                    // must be named TrasladoP to produce a row.
                                                    if (lxTraslado.Name == Prefijo + "TrasladoP")
                                                    {
                                                        int ldgPagoTras = data.Tables["ComplementosPagosTraslado"].Rows.Count;

                                                        DataRow lxTable3 = data.Tables["ComplementosPagosTraslado"].NewRow();
                                                        lxTable3["CVE_ENC"] = ldgPagoTras + 1;
                                                        lxTable3["CVE_BLOQ"] = DBNull.Value;
                                                        lxTable3["NUM_DOC"] = ldgPagoTras + 1;
                                                        lxTable3["FHA_ALTA"] = DateTime.Now;
                                                        lxTable3["FHA_CAMBIO"] = DBNull.Value;
                                                        lxTable3["USUARIO"] = LoaderSettings.User;
                                                        lxTable3["ULTIMOUSR"] = DBNull.Value;
                                                        lxTable3["ACTUALIZADO"] = DBNull.Value;
                                                        lxTable3["NUMDOCPADRE"] = 0;
                                                        lxTable3["BLQPADRE"] = 0;
                                                        lxTable3["CONT_ENC"] = 1;
                                                        lxTable3["OperacionId"] = ldgPago;
                                                        lxTable3["Traslado"] = "P";

                                                        foreach (XmlAttribute lxAttr in lxTraslado.Attributes)
                                                        {
                                                            var Name = lxAttr.Name.ToLower();
                                                            switch (Name)
                                                            {
                                                                case "impuestop":
                                                                    // Same code-to-name translation as for payment-level
                                                                    // withholdings; unknown codes leave Impuesto unset.
                                                                    Name = lxAttr.Value.ToString();
                                                                    switch (Name)
                                                                    {
                                                                        case "001":
                                                                            lxTable3["Impuesto"] = "ISR";
                                                                            break;

                                                                        case "002":
                                                                            lxTable3["Impuesto"] = "IVA";
                                                                            break;

                                                                        case "003":
                                                                            lxTable3["Impuesto"] = "IEPS";
                                                                            break;
                                                                    }
                                                                    break;

                                                                case "importep":
                                                                    lxTable3["Importe"] = lxAttr.Value;
                                                                    break;

                                                                // Payment-level transfers additionally carry factor
                                                                // type, rate and base.
                                                                case "tipofactorp":
                                                                    lxTable3["TipoFactor"] = lxAttr.Value;
                                                                    break;

                                                                case "tasaocuotap":
                                                                    lxTable3["TasaOCuota"] = lxAttr.Value;
                                                                    break;

                                                                case "basep":
                                                                    lxTable3["Base"] = lxAttr.Value;
                                                                    break;
                                                            }
                                                        }
                                                        lxTable3.Table.Rows.Add(lxTable3);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                // Incremented after each Pago, so the first-Pago test above sees 0
                                // only once per complement element; the count restarts for each
                                // element that passes the prefix test.
                                ldocRelacionado++;
                            }
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                // Any failure, including a bad row index or a failed conversion, reaches the
                // caller as a plain Exception carrying only the original message, without the
                // original type or stack trace; rows already added before the failure stay in the
                // tables.
                throw new Exception(Ex.Message);
            }
        }
    }
}
