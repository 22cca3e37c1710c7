/*
 * Holds fixed name strings, grouped into one nested class per record kind: master documents,
 * invoice headers and lines, taxes, payment complements, foreign-trade data, fuel statements,
 * vouchers, catalogs and import logs. No method computes or changes anything; every member is a
 * public const string, so the only behaviour is the value each name yields. Code elsewhere reads
 * them as ColumnsName.Group.Name; for example, ColumnsName.gMaestra.UUID yields "UUID". Most
 * groups repeat the same eleven shared names, but each repeat is its own constant, so editing one
 * group never changes another.
 */
using System;

namespace ImportCore.Import
{
    /// <summary>
    /// Works only as a container: all data lives in nested classes whose members are const. A const
    /// is a static compile-time value, so callers reach them through the type name and need no
    /// instance. A const value is also copied into every assembly that compiles against it, so
    /// after a value here is changed, those assemblies must be rebuilt before they see the new
    /// text.
    /// </summary>
    public class ColumnsName
    {
        /// <summary>
        /// The constructor is empty and the outer class has no fields, so an instance carries no
        /// state. Nothing in this type needs construction before the nested constants can be used.
        /// </summary>
        public ColumnsName()
        {

        }

        /// <summary>
        /// Names for the master document record, the broadest group in the file. It mixes the
        /// shared eleven-name block with identity, party, amount, status and date names. Several
        /// names here, such as Iva, Subtotal, Total and UUID, also appear in other groups. Those
        /// are separate constants that happen to share a value, not references to this class.
        /// </summary>
        public class gMaestra
        {
            /// <summary>
            /// Start of the eleven-name block (CVE_ENC through CONT_ENC) that most groups in this
            /// file repeat word for word. In each block the identifier and its value are the same
            /// text. If one of these names has to change, every group that repeats it holds its own
            /// copy and must be edited one by one.
            /// </summary>
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            /// <summary>
            /// From here on the names belong only to this group. Unlike the upper-case block above,
            /// these use mixed case, and the exact case of each value is part of the name. Keep it
            /// as written instead of normalising it.
            /// </summary>
            public const string TipoComprobante = "TipoComprobante";
            public const string Folio = "Folio";
            public const string Origen = "Origen";
            public const string RazonSocialEmisor = "RazonSocialEmisor";
            public const string RazonSocialReceptor = "RazonSocialReceptor";
            public const string RFCEmisor = "RFCEmisor";
            public const string RFCReceptor = "RFCReceptor";
            public const string Serie = "Serie";
            public const string UUID = "UUID";
            /// <summary>
            /// The value "Xml" differs in case from gBitacora.XML, whose value is "XML". The two
            /// are distinct strings, so anything that matches names case-sensitively will treat
            /// them as different keys.
            /// </summary>
            public const string Xml = "Xml";
            public const string Mes = "Mes";
            public const string Moneda = "Moneda";
            public const string Informacion = "Informacion";
            public const string ClaveNomina = "ClaveNomina";
            public const string TipoNomina = "TipoNomina";
            public const string PeriodicidadPago = "PeriodicidadPago";
            public const string AcuseCancelado = "AcuseCancelado";
            public const string Version = "Version";
            public const string FormaDePago = "FormaDePago";
            public const string MetodoDePago = "MetodoDePago";
            public const string Estatus = "Estatus";
            public const string FechaIni = "FechaIni";
            public const string FechaActualizacion = "FechaActualizacion";
            public const string LugarExpedicion = "LugarExpedicion";
            /// <summary>
            /// Five numbered names, Observaciones1 to Observaciones5, with no single unnumbered
            /// Observaciones in this group. ComercioExterior, eClient and eSupplier each define the
            /// plain "Observaciones" instead, which is a different string from any of these five.
            /// </summary>
            public const string Observaciones1 = "Observaciones1";
            public const string Observaciones2 = "Observaciones2";
            public const string Observaciones3 = "Observaciones3";
            public const string Observaciones4 = "Observaciones4";
            public const string Observaciones5 = "Observaciones5";
            public const string FechaTimbrado = "FechaTimbrado";
            public const string FechaPago = "FechaPago";
            public const string FechaGeneracionPoliza = "FechaGeneracionPoliza";
            public const string FechaFacturacion = "FechaFacturacion";
            public const string FechaCancelacion = "FechaCancelacion";
            public const string FechaCambioEstatus = "FechaCambioEstatus";
            public const string PolizaGenerada = "PolizaGenerada";
            public const string AgrupacionId = "AgrupacionId";
            public const string IdPDF = "IdPDF";
            /// <summary>
            /// Iva, Subtotal and Total have the same values as the gComprobanteENC constants of the
            /// same names. Descuento does as well, defined further down in both groups. They are
            /// still independent constants, so a rename in one group leaves the other group
            /// unchanged.
            /// </summary>
            public const string Iva = "Iva";
            public const string Subtotal = "Subtotal";
            public const string Total = "Total";
            public const string Anio = "Anio";
            public const string Cancelado = "Cancelado";
            public const string TipoCambio = "TipoCambio";
            public const string IsValid = "IsValid";
            public const string CanceladoContabilizado = "CanceladoContabilizado";
            public const string Descuento = "Descuento";
            public const string ISHPorcentaje = "ISHPorcentaje";
            public const string ISHImporte = "ISHImporte";
            public const string MontoPago = "MontoPago";
            public const string Sucursal = "Sucursal";
            public const string RfcProvCertif = "RfcProvCertif";
            public const string Leyenda = "Leyenda";
        }

        /// <summary>
        /// Names for a third-party record: the shared block, a link name and four party fields,
        /// each suffixed with the class name itself. The suffix is part of every value; for
        /// example, RfcACuentaTerceros yields "RfcACuentaTerceros", not "Rfc".
        /// </summary>
        public class ACuentaTerceros
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            /// <summary>
            /// Its value "gMaestraID" is spelled differently from the "IdgMaestra" used by
            /// gComprobanteENC, gBitacora and the local-tax groups. Code that expects one spelling
            /// will not match the other, so choose the constant from the group being handled.
            /// </summary>
            public const string gMaestraID = "gMaestraID";
            public const string NombreACuentaTerceros = "NombreACuentaTerceros";
            public const string RfcACuentaTerceros = "RfcACuentaTerceros";
            public const string RegimenFiscalACuentaTerceros = "RegimenFiscalACuentaTerceros";
            public const string DomicilioFiscalACuentaTerceros = "DomicilioFiscalACuentaTerceros";
        }


        /// <summary>
        /// Names for a relation-type record: the shared block plus Tipo, UUIDMaestra and
        /// IdOperacion. UUIDRelacionadoCFDI below repeats UUIDMaestra and IdOperacion with the same
        /// values, and uses IdTipo and TipoRelacion in place of Tipo.
        /// </summary>
        public class TipoRelacionCFDI
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Tipo = "Tipo";
            /// <summary>
            /// "UUIDMaestra" is a separate value from the plain "UUID" found in gMaestra,
            /// gComprobanteENC and other groups. The two strings never compare equal.
            /// </summary>
            public const string UUIDMaestra = "UUIDMaestra";
            public const string IdOperacion = "IdOperacion";
            }

        /// <summary>
        /// Names for a related-UUID record. Besides the shared block, it carries the relation names
        /// listed for TipoRelacionCFDI plus UUIDRelacionado, the one name unique to this group.
        /// </summary>
        public class UUIDRelacionadoCFDI
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string IdTipo = "IdTipo";
            public const string TipoRelacion = "TipoRelacion";
            public const string UUIDMaestra = "UUIDMaestra";
            public const string IdOperacion = "IdOperacion";
            public const string UUIDRelacionado = "UUIDRelacionado";
        }


        /// <summary>
        /// Names for an invoice header record. After the shared block it lists issuer (Emisor) and
        /// receiver (Receptor) address and identity fields in matching sets, followed by seal,
        /// certificate, relation and period names. Some names, such as ReceptorNumRegIdTrib, have
        /// the same value as a constant in ComercioExterior.
        /// </summary>
        public class gComprobanteENC
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string CantidadConLetra = "CantidadConLetra";
            public const string CondicionesDePago = "CondicionesDePago";
            public const string Descuento = "Descuento";
            public const string EmisorCalle = "EmisorCalle";
            public const string EmisorCodigoPostal = "EmisorCodigoPostal";
            public const string EmisorColonia = "EmisorColonia";
            public const string EmisorEstado = "EmisorEstado";
            public const string EmisorMunicipio = "EmisorMunicipio";
            public const string EmisorNoExterior = "EmisorNoExterior";
            public const string EmisorPais = "EmisorPais";
            public const string EmisorRazonSocial = "EmisorRazonSocial";
            public const string EmisorRFC = "EmisorRFC";
            public const string Folio = "Folio";
            public const string FormaDePago = "FormaDePago";
            public const string NoCertificado = "NoCertificado";
            public const string ReceptorCalle = "ReceptorCalle";
            public const string ReceptorCodigoPostal = "ReceptorCodigoPostal";
            public const string ReceptorColonia = "ReceptorColonia";
            public const string ReceptorEstado = "ReceptorEstado";
            public const string ReceptorMunicipio = "ReceptorMunicipio";
            public const string ReceptorNoExterior = "ReceptorNoExterior";
            public const string ReceptorPais = "ReceptorPais";
            public const string ReceptorRazonSocial = "ReceptorRazonSocial";
            public const string ReceptorRFC = "ReceptorRFC";
            /// <summary>
            /// SelloCFD and Sello are two different values, "SelloCFD" and "Sello". Neither one
            /// stands in for the other.
            /// </summary>
            public const string SelloCFD = "SelloCFD";
            public const string Sello = "Sello";
            public const string Serie = "Serie";
            public const string UUID = "UUID";
            public const string Confirmacion = "Confirmacion";
            public const string TipoRelacion = "TipoRelacion";
            public const string CfdiRelacionadoUUID = "CfdiRelacionadoUUID";
            public const string ReceptorResidenciafiscal = "ReceptorResidenciafiscal";
            public const string ReceptorNumRegIdTrib = "ReceptorNumRegIdTrib";
            public const string ReceptorUsoCFDI = "ReceptorUsoCFDI";
            public const string FechaTimbrado = "FechaTimbrado";
            /// <summary>
            /// IdgMaestra uses the same spelling as gBitacora, ImpuestosLocales and the two
            /// local-tax detail groups. ACuentaTerceros uses "gMaestraID" instead.
            /// </summary>
            public const string IdgMaestra = "IdgMaestra";
            public const string Iva = "Iva";
            public const string Subtotal = "Subtotal";
            public const string Total = "Total";
            public const string Periodicidad = "Periodicidad";
            public const string Meses = "Meses";
            public const string Anio = "Anio";
            public const string EmisorFacAtrAdquirente = "EmisorFacAtrAdquirente";
            public const string Exportacion = "Exportacion";
            public const string DomicilioFiscalReceptor = "DomicilioFiscalReceptor";
            public const string RegimenFiscalReceptor = "RegimenFiscalReceptor";
            public const string RegimenFiscal = "RegimenFiscal";
            /// <summary>
            /// "NoCertificadoCFDI" is a separate value from the "NoCertificado" above, so the group
            /// holds two distinct certificate-number names.
            /// </summary>
            public const string NoCertificadoCFDI = "NoCertificadoCFDI";
        }

        /// <summary>
        /// Names for invoice line records. Its common block differs from the usual eleven names: it
        /// begins with idDet, lists the shared names in a different order, and has no ULTIMOUSR,
        /// NUMDOCPADRE or BLQPADRE. ValesDeDespensaDET uses the same layout.
        /// </summary>
        public class gComprobanteDET
        {
            /// <summary>
            /// idDet takes the first slot here instead of CVE_ENC. Code written against the
            /// eleven-name block cannot assume this group has the same members.
            /// </summary>
            public const string idDet = "idDet";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string CVE_ENC = "CVE_ENC";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string USUARIO = "USUARIO";
            public const string CONT_ENC = "CONT_ENC";
            public const string Descripcion = "Descripcion";
            public const string noIdentificacion = "noIdentificacion";
            public const string unidad = "unidad";
            public const string ClaveProducto = "ClaveProducto";
            public const string ClaveProdServ = "ClaveProdServ";
            public const string ClaveUnidad = "ClaveUnidad";
            public const string TrasladoImpuesto = "TrasladoImpuesto";
            public const string TrasladoTipoFactor = "TrasladoTipoFactor";
            public const string RetencionImpuesto = "RetencionImpuesto";
            public const string RetencionTipoFactor = "RetencionTipoFactor";
            public const string Cantidad = "Cantidad";
            public const string Importe = "Importe";
            public const string valorUnitario = "valorUnitario";
            public const string DescuentoConcepto = "DescuentoConcepto";
            public const string TrasladoBase = "TrasladoBase";
            public const string TrasladoTasaoCuota = "TrasladoTasaoCuota";
            public const string TrasladoImporte = "TrasladoImporte";
            public const string IvaTraslado = "IvaTraslado";
            public const string IEPSTraslado = "IEPSTraslado";
            public const string RetencionBase = "RetencionBase";
            public const string RetencionTasaoCuota = "RetencionTasaoCuota";
            public const string RetencionImporte = "RetencionImporte";
            /// <summary>
            /// The identifier and the value differ: ObjImp yields "ObjetoImp". Search for the
            /// value, not the identifier, when tracing where this name is matched in data.
            /// </summary>
            public const string ObjImp = "ObjetoImp";
            /// <summary>
            /// The value "ClaveGuidDet" also appears in ImpuestoProducto.ClaveGuidDet. Because the
            /// two groups share this value, it is the one line-level name common to both.
            /// </summary>
            public const string ClaveGuidDet = "ClaveGuidDet";
            public const string NumeroPedimento = "NumeroPedimento";
        }

        /// <summary>
        /// Names for transferred-tax records: the shared block plus lower-case tax fields and two
        /// names with a "g" prefix. The lower-case values ("impuesto", "tipoFactor", "tasa",
        /// "importe") differ in case from the capitalised names used by the ComplementosPagos tax
        /// groups.
        /// </summary>
        public class ImpuestosTraslados
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            /// <summary>
            /// These four values are lower-case or camel-case, while Base below is capitalised.
            /// Copy the exact case when adding a related name to this group.
            /// </summary>
            public const string impuesto = "impuesto";
            public const string tipoFactor = "tipoFactor";
            public const string IdComprobante = "IdComprobante";
            public const string tasa = "tasa";
            public const string importe = "importe";
            public const string Base = "Base";
            /// <summary>
            /// The identifier carries a "g" prefix but the value does not: gClave_Impuesto yields
            /// "Clave_Impuesto". ImpuestosRetenciones.gClave_Impuesto yields the same string.
            /// </summary>
            public const string gClave_Impuesto = "Clave_Impuesto";
            /// <summary>
            /// The value "Tipo Factor" contains a space. It is therefore not the same string as
            /// tipoFactor ("tipoFactor") in this group, nor as ImpuestosRetenciones.gTipoFactor
            /// ("TipoFactor").
            /// </summary>
            public const string gTipo_Factor = "Tipo Factor";
        }

        /// <summary>
        /// Names for withheld-tax records. Like ImpuestosTraslados, it pairs lower-case field names
        /// with "g"-prefixed identifiers, but it has no lower-case tipoFactor or tasa. The factor,
        /// rate and base names exist here only under the g prefix.
        /// </summary>
        public class ImpuestosRetenciones
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string impuesto = "impuesto";
            public const string IdComprobante = "IdComprobante";
            public const string importe = "importe";
            public const string gClave_Impuesto = "Clave_Impuesto";
            /// <summary>
            /// The three g-prefixed identifiers below drop the prefix in their values, giving
            /// "TipoFactor", "TasaOCuota" and "Base". gTipoFactor has no space in its value, unlike
            /// the transferred-tax counterpart above.
            /// </summary>
            public const string gTipoFactor = "TipoFactor";
            public const string gTasaOCuota = "TasaOCuota";
            public const string gBase = "Base";
        }

        /// <summary>
        /// Names for a payment record inside a payment complement: the shared block, payment fields
        /// that mostly carry a "P" suffix, bank-account fields, seal fields, and three link names
        /// (ComprobanteId, ComprobanteBookId, OperacionId).
        /// </summary>
        public class ComplementosPagosPago
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Version = "Version";
            /// <summary>
            /// The trailing "P" is part of each value: FormaDePagoP, MonedaP and TipoCambioP yield
            /// strings that differ from gMaestra's "FormaDePago", "Moneda" and "TipoCambio".
            /// </summary>
            public const string FormaDePagoP = "FormaDePagoP";
            public const string MonedaP = "MonedaP";
            public const string TipoCambioP = "TipoCambioP";
            public const string Monto = "Monto";
            public const string NumOperacion = "NumOperacion";
            public const string RfcEmisorCtaOrd = "RfcEmisorCtaOrd";
            public const string NomBancoOrdExt = "NomBancoOrdExt";
            public const string CtaOrdenante = "CtaOrdenante";
            public const string RfcEmisorCtaBen = "RfcEmisorCtaBen";
            public const string CtaBeneficiario = "CtaBeneficiario";
            public const string TipoCadPago = "TipoCadPago";
            public const string CertPago = "CertPago";
            public const string CadPago = "CadPago";
            public const string SelloPago = "SelloPago";
            public const string RFC = "RFC";
            public const string IsGenerated = "IsGenerated";
            /// <summary>
            /// ComprobanteId and ComprobanteBookId have the same values as the gRecibos constants
            /// of the same names. OperacionId is shared by every ComplementosPagos group and by
            /// several foreign-trade groups.
            /// </summary>
            public const string ComprobanteId = "ComprobanteId";
            public const string ComprobanteBookId = "ComprobanteBookId";
            public const string FechaPago = "FechaPago";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for the totals record of a payment complement. There is one retention total per
        /// tax name (IVA, ISR, IEPS), then transferred base and tax amounts for each rate bucket,
        /// then MontoTotalPagos.
        /// </summary>
        public class ComplementosPagosPagoTotales
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string TotalRetencionesIVA = "TotalRetencionesIVA";
            public const string TotalRetencionesISR = "TotalRetencionesISR";
            public const string TotalRetencionesIEPS = "TotalRetencionesIEPS";
            /// <summary>
            /// The transferred names come in base/tax pairs for IVA16, IVA8 and IVA0, so there are
            /// six names. The exempt bucket has only TotalTrasladosBaseIVAExento and no matching
            /// tax-amount name.
            /// </summary>
            public const string TotalTrasladosBaseIVA16 = "TotalTrasladosBaseIVA16";
            public const string TotalTrasladosImpuestoIVA16 = "TotalTrasladosImpuestoIVA16";
            public const string TotalTrasladosBaseIVA8 = "TotalTrasladosBaseIVA8";
            public const string TotalTrasladosImpuestoIVA8 = "TotalTrasladosImpuestoIVA8";
            public const string TotalTrasladosBaseIVA0 = "TotalTrasladosBaseIVA0";
            public const string TotalTrasladosImpuestoIVA0 = "TotalTrasladosImpuestoIVA0";
            public const string TotalTrasladosBaseIVAExento = "TotalTrasladosBaseIVAExento";
            public const string MontoTotalPagos = "MontoTotalPagos";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for a document related to a payment. Several fields carry a "DR" suffix (MonedaDR,
        /// TipoCambioDR, MetodoDePagoDR, ObjetoImpDR), next to plain Serie and Folio values that
        /// equal gMaestra's.
        /// </summary>
        public class ComplementosPagosDoctoRelacionado
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string IdDocumento = "IdDocumento";
            public const string Serie = "Serie";
            public const string Folio = "Folio";
            public const string MonedaDR = "MonedaDR";
            public const string TipoCambioDR = "TipoCambioDR";
            public const string MetodoDePagoDR = "MetodoDePagoDR";
            public const string NumParcialidad = "NumParcialidad";
            /// <summary>
            /// ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are three separate names, one per amount
            /// the record holds. NumParcialidad sits just before them.
            /// </summary>
            public const string ImpSaldoAnt = "ImpSaldoAnt";
            public const string ImpPagado = "ImpPagado";
            public const string ImpSaldoInsoluto = "ImpSaldoInsoluto";
            public const string ObjetoImpDR = "ObjetoImpDR";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for the tax summary of a payment complement: the shared block plus
        /// TotalImpuestosRetenidos, TotalImpuestosTrasladados and OperacionId.
        /// </summary>
        public class ComplementosPagosImpuestos
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string TotalImpuestosRetenidos = "TotalImpuestosRetenidos";
            public const string TotalImpuestosTrasladados = "TotalImpuestosTrasladados";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for one transferred tax inside a payment complement. These use capitalised values
        /// such as "Impuesto" and "Importe", which differ in case from ImpuestosTraslados'
        /// lower-case "impuesto" and "importe".
        /// </summary>
        public class ComplementosPagosTraslado
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Impuesto = "Impuesto";
            public const string TipoFactor = "TipoFactor";
            public const string TasaOCuota = "TasaOCuota";
            public const string Importe = "Importe";
            public const string OperacionId = "OperacionId";
            /// <summary>
            /// This group has a name with the same value as its own class, "Traslado".
            /// ComplementosPagosRetencion likewise has "Retencion".
            /// </summary>
            public const string Traslado = "Traslado";
            public const string Base = "Base";
        }

        /// <summary>
        /// Holds the same set of value names as ComplementosPagosTraslado, apart from Retencion
        /// replacing Traslado, but lists them in a different order. A const's declaration order has
        /// no effect on its value, so the order does not matter to code that reads a name.
        /// </summary>
        public class ComplementosPagosRetencion
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Impuesto = "Impuesto";
            public const string Importe = "Importe";
            public const string OperacionId = "OperacionId";
            public const string Retencion = "Retencion";
            public const string Base = "Base";
            public const string TipoFactor = "TipoFactor";
            public const string TasaOCuota = "TasaOCuota";
        }

        /// <summary>
        /// Names for a log record: the shared block plus file, origin, message, event, date and
        /// link names (IdgMaestra, SolicitudId, UUID).
        /// </summary>
        public class gBitacora
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            /// <summary>
            /// "gUsuario" is a distinct value from the shared USUARIO ("USUARIO") defined in the
            /// same group, so the group has two user-related names.
            /// </summary>
            public const string gUsuario = "gUsuario";
            public const string FileName = "FileName";
            public const string FullFileName = "FullFileName";
            public const string Origen = "Origen";
            public const string Message = "Message";
            public const string XML = "XML";
            public const string Evento = "Evento";
            public const string FechaImportacion = "FechaImportacion";
            public const string FechaDeEvento = "FechaDeEvento";
            public const string IdgMaestra = "IdgMaestra";
            public const string SolicitudId = "SolicitudId";
            public const string UUID = "UUID";
        }

        /// <summary>
        /// Names for a payroll-receipt record, the longest group in the file. After the shared
        /// block it lists employee, employer, period, payment, perception/deduction, overtime,
        /// disability, retirement and severance names, plus flag and link names.
        /// </summary>
        public class gRecibos
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string TipoNomina = "TipoNomina";
            public const string EmisorCurp = "EmisorCurp";
            public const string Sindicalizado = "Sindicalizado";
            public const string ClaveEntFed = "ClaveEntFed";
            public const string SubRFCLabora = "SubRFCLabora";
            public const string TipoOtroPago = "TipoOtroPago";
            public const string OtroPagoClave = "OtroPagoClave";
            public const string Version = "Version";
            public const string Series_Folios = "Series_Folios";
            public const string ConceptoPago = "ConceptoPago";
            public const string ClaveNomina = "ClaveNomina";
            public const string FormaPago = "FormaPago";
            public const string CondicionesDePago = "CondicionesDePago";
            public const string MetodoPago = "MetodoPago";
            /// <summary>
            /// ErrorMessage here equals FailImport.ErrorMessage. Both yield "ErrorMessage" but are
            /// separate constants.
            /// </summary>
            public const string ErrorMessage = "ErrorMessage";
            public const string NoInterior = "NoInterior";
            /// <summary>
            /// The value is "IdOperation", which is not the same string as the "IdOperacion" used
            /// by TipoRelacionCFDI, UUIDRelacionadoCFDI, the fuel-statement groups and Divisas.
            /// </summary>
            public const string IdOperation = "IdOperation";
            public const string Folio = "Folio";
            public const string TipoRegimen = "TipoRegimen";
            public const string TipoPercepcion_Deduccion = "TipoPercepcion_Deduccion";
            public const string TipoMovimiento = "TipoMovimiento";
            public const string TipoJornada = "TipoJornada";
            public const string TipoHorasExtra = "TipoHorasExtra";
            public const string TipoContrato = "TipoContrato";
            public const string Sucursal = "Sucursal";
            public const string Serie = "Serie";
            public const string RiesgoPuesto = "RiesgoPuesto";
            public const string RFC = "RFC";
            public const string RegistroPatronal = "RegistroPatronal";
            public const string RfcPatronOrigen = "RfcPatronOrigen";
            public const string Referencia = "Referencia";
            public const string RazonSocial = "RazonSocial";
            public const string Puesto = "Puesto";
            public const string PeriodicidadPago = "PeriodicidadPago";
            public const string Pais = "Pais";
            public const string NumSeguridadSocial = "NumSeguridadSocial";
            public const string NumEmpleado = "NumEmpleado";
            public const string NoExterior = "NoExterior";
            public const string NoControl = "NoControl";
            public const string Municipio = "Municipio";
            public const string Moneda = "Moneda";
            public const string Localidad = "Localidad";
            public const string Estado = "Estado";
            public const string Email = "Email";
            public const string Departamento = "Departamento";
            public const string CURP = "CURP";
            public const string Concepto = "Concepto";
            public const string Colonia = "Colonia";
            public const string CodigoPostal = "CodigoPostal";
            public const string Clave = "Clave";
            public const string CLABE = "CLABE";
            public const string Calle = "Calle";
            public const string Banco = "Banco";
            public const string CuentaBancaria = "CuentaBancaria";
            public const string Antiguedad = "Antiguedad";
            public const string OrigenRecurso = "OrigenRecurso";
            public const string OtroPagoConcepto = "OtroPagoConcepto";
            public const string FechaPago = "FechaPago";
            public const string FechaInicioRelLaboral = "FechaInicioRelLaboral";
            public const string FechaInicialPago = "FechaInicialPago";
            public const string FechaFinalPago = "FechaFinalPago";
            /// <summary>
            /// IsInZalrevik and IsCanceled are flag columns kept here instead of in gMaestra.
            /// </summary>
            public const string IsInZalrevik = "IsInZalrevik";
            public const string IsCanceled = "IsCanceled";
            /// <summary>
            /// ComprobanteBookId and ComprobanteId have the same values as the
            /// ComplementosPagosPago constants of the same names. IdBitacora and Procesado follow
            /// and exist only in this group.
            /// </summary>
            public const string ComprobanteBookId = "ComprobanteBookId";
            public const string ComprobanteId = "ComprobanteId";
            public const string IdBitacora = "IdBitacora";
            public const string Procesado = "Procesado";
            public const string Total = "Total";
            public const string TipoIncapacidad = "TipoIncapacidad";
            /// <summary>
            /// The value "TipodeCambio" has a lower-case "d". It differs from gMaestra's
            /// "TipoCambio" and from ComercioExterior's "TipoCambioUSD".
            /// </summary>
            public const string TipodeCambio = "TipodeCambio";
            public const string Subtotal = "Subtotal";
            public const string SalarioDiarioIntegrado = "SalarioDiarioIntegrado";
            public const string SalarioBaseCotApor = "SalarioBaseCotApor";
            public const string NumDiasPagados = "NumDiasPagados";
            public const string IVAImporte = "IVAImporte";
            public const string ImportePagadoHorasExtra = "ImportePagadoHorasExtra";
            public const string ImporteGravado = "ImporteGravado";
            public const string ImporteExento = "ImporteExento";
            public const string HorasExtra = "HorasExtra";
            public const string DiasIncapacidad = "DiasIncapacidad";
            public const string DiasHorasExtra = "DiasHorasExtra";
            public const string DescuentoIncapacidad = "DescuentoIncapacidad";
            public const string MontoRecursoPropio = "MontoRecursoPropio";
            public const string SubPorcentajeTiempo = "SubPorcentajeTiempo";
            public const string AccionValorMercado = "AccionValorMercado";
            public const string AccionPrecioAlOtorgarse = "AccionPrecioAlOtorgarse";
            /// <summary>
            /// The "Jub" prefix marks five related names, JubTotalPagado through
            /// JubIngresoNoAcumulable. The "Sep" names below form a second set of five with the
            /// same pattern.
            /// </summary>
            public const string JubTotalPagado = "JubTotalPagado";
            public const string JubTotalParcialidad = "JubTotalParcialidad";
            public const string JubMontoDiario = "JubMontoDiario";
            public const string JubIngresoAcumulable = "JubIngresoAcumulable";
            public const string JubIngresoNoAcumulable = "JubIngresoNoAcumulable";
            public const string SepTotalPagado = "SepTotalPagado";
            public const string SepNumAniosServicio = "SepNumAniosServicio";
            public const string SepUltimoSueldoMensOrd = "SepUltimoSueldoMensOrd";
            public const string SepIngresoAcumulable = "SepIngresoAcumulable";
            public const string SepIngresoNoAcumulable = "SepIngresoNoAcumulable";
            public const string OtroPagoImporte = "OtroPagoImporte";
            public const string OtroPagoSubsidioCausado = "OtroPagoSubsidioCausado";
            public const string CompensacionSaldoAFavor = "CompensacionSaldoAFavor";
            public const string CompensacionAnio = "CompensacionAnio";
            public const string CompensacionRemanenteSalFav = "CompensacionRemanenteSalFav";
            public const string DeduccionImporte = "DeduccionImporte";
            public const string ImporteMonetario = "ImporteMonetario";
        }

        /// <summary>
        /// Names for a foreign-trade record: the shared block, operation and certificate fields,
        /// then address sets for Destinatario, Emisor and Receptor, then owner, USD and three
        /// operation-link names.
        /// </summary>
        public class ComercioExterior
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Version = "Version";
            public const string TipoOperacion = "TipoOperacion";
            public const string ClaveDePedimento = "ClaveDePedimento";
            public const string NumCertificadoOrigen = "NumCertificadoOrigen";
            public const string NumeroExportadorConfiable = "NumeroExportadorConfiable";
            public const string Incoterm = "Incoterm";
            public const string Observaciones = "Observaciones";
            public const string EmisorCurp = "EmisorCurp";
            public const string ReceptorCurp = "ReceptorCurp";
            public const string ReceptorNumRegIdTrib = "ReceptorNumRegIdTrib";
            /// <summary>
            /// The Destinatario names form the largest address set in this group, with identity
            /// fields (NumRegIdTrib, Rfc, Curp, Nombre) ahead of the address fields. Emisor and
            /// Receptor have their own address sets further down. Their "EmisorCalle" and similar
            /// values equal those in gComprobanteENC.
            /// </summary>
            public const string DestinatarioNumRegIdTrib = "DestinatarioNumRegIdTrib";
            public const string DestinatarioRfc = "DestinatarioRfc";
            public const string DestinatarioCurp = "DestinatarioCurp";
            public const string DestinatarioNombre = "DestinatarioNombre";
            public const string DestinatarioCalle = "DestinatarioCalle";
            public const string DestinatarioNumeroExterior = "DestinatarioNumeroExterior";
            public const string DestinatarioNumeroInterior = "DestinatarioNumeroInterior";
            public const string DestinatarioColonia = "DestinatarioColonia";
            public const string DestinatarioLocalidad = "DestinatarioLocalidad";
            public const string DestinatarioReferencia = "DestinatarioReferencia";
            public const string DestinatarioMunicipio = "DestinatarioMunicipio";
            public const string DestinatarioEstado = "DestinatarioEstado";
            public const string DestinatarioPais = "DestinatarioPais";
            public const string DestinatarioCodigoPostal = "DestinatarioCodigoPostal";
            public const string MotivoTraslado = "MotivoTraslado";
            public const string EmisorCalle = "EmisorCalle";
            public const string EmisorNumeroExterior = "EmisorNumeroExterior";
            public const string EmisorNumeroInterior = "EmisorNumeroInterior";
            public const string EmisorColonia = "EmisorColonia";
            public const string EmisorLocalidad = "EmisorLocalidad";
            public const string EmisorReferencia = "EmisorReferencia";
            public const string EmisorMunicipio = "EmisorMunicipio";
            public const string EmisorEstado = "EmisorEstado";
            public const string EmisorPais = "EmisorPais";
            public const string EmisorCodigoPostal = "EmisorCodigoPostal";
            public const string ReceptorCalle = "ReceptorCalle";
            public const string ReceptorNumeroExterior = "ReceptorNumeroExterior";
            public const string ReceptorNumeroInterior = "ReceptorNumeroInterior";
            public const string ReceptorColonia = "ReceptorColonia";
            public const string ReceptorLocalidad = "ReceptorLocalidad";
            public const string ReceptorReferencia = "ReceptorReferencia";
            public const string ReceptorMunicipio = "ReceptorMunicipio";
            public const string ReceptorEstado = "ReceptorEstado";
            public const string ReceptorPais = "ReceptorPais";
            public const string ReceptorCodigoPostal = "ReceptorCodigoPostal";
            public const string PropietarioNumRegIdTrib = "PropietarioNumRegIdTrib";
            public const string PropietarioResidenciaFiscal = "PropietarioResidenciaFiscal";
            public const string CertificadoOrigen = "CertificadoOrigen";
            public const string Subdivision = "Subdivision";
            public const string TipoCambioUSD = "TipoCambioUSD";
            public const string TotalUSD = "TotalUSD";
            /// <summary>
            /// Three separate link names, "OperacionId", "OperacionBookId" and
            /// "OperacionGenericId". Only OperacionId also appears in other groups.
            /// </summary>
            public const string OperacionId = "OperacionId";
            public const string OperacionBookId = "OperacionBookId";
            public const string OperacionGenericId = "OperacionGenericId";
        }

        /// <summary>
        /// Names for a goods line of a foreign-trade record: the shared block, identification,
        /// tariff, customs quantity and value fields, and OperacionId.
        /// </summary>
        public class ComercioExteriorMercancia
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string NoIdentificacion = "NoIdentificacion";
            public const string FraccionArancelaria = "FraccionArancelaria";
            public const string UnidadAduana = "UnidadAduana";
            public const string CantidadAduana = "CantidadAduana";
            public const string ValorUnitarioAduana = "ValorUnitarioAduana";
            public const string ValorDolares = "ValorDolares";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for the specific description of a goods line: the shared block plus Marca, Modelo,
        /// SubModelo, NumeroSerie and OperacionId.
        /// </summary>
        public class MercanciaDescripcionEspecifica
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Marca = "Marca";
            public const string Modelo = "Modelo";
            public const string SubModelo = "SubModelo";
            public const string NumeroSerie = "NumeroSerie";
            public const string OperacionId = "OperacionId";
        }

        /// <summary>
        /// Names for a tax tied to a product line. IdDetalle and ClaveGuidDet are two separate link
        /// names. ClaveGuidDet has the same value as gComprobanteDET.ClaveGuidDet.
        /// </summary>
        public class ImpuestoProducto
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string IdDetalle = "IdDetalle";
            public const string Impuesto = "Impuesto";
            public const string TipoFactor = "TipoFactor";
            /// <summary>
            /// Tipo yields "Tipo", the same value as TipoRelacionCFDI.Tipo, and sits next to the
            /// usual Impuesto, TipoFactor, Base, Importe and TasaOCuota names.
            /// </summary>
            public const string Tipo = "Tipo";
            public const string Base = "Base";
            public const string Importe = "Importe";
            public const string TasaOCuota = "TasaOCuota";
            public const string ClaveGuidDet = "ClaveGuidDet";
        }

        /// <summary>
        /// Names for an order-number addendum: the shared block plus numOrden, whose value starts
        /// with a lower-case letter, and UUID.
        /// </summary>
        public class AddendaNumOrden
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string numOrden = "numOrden";
            public const string UUID = "UUID";
        }

        /// <summary>
        /// Names for a fuel account-statement header: the shared block plus UUID, TipoOperacion,
        /// NumeroDeCuenta, SubTotal and Total. The value "SubTotal" has a capital T, unlike the
        /// "Subtotal" in gMaestra, gComprobanteENC and gRecibos.
        /// </summary>
        public class EstadoDeCuentaCombustible
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string UUID = "UUID";
            public const string TipoOperacion = "TipoOperacion";
            public const string NumeroDeCuenta = "NumeroDeCuenta";
            public const string SubTotal = "SubTotal";
            public const string Total = "Total";
        }
        
        /// <summary>
        /// Names for one concept line of a fuel statement. IdOperacion and UUID are its link names,
        /// followed by station, fuel, quantity and amount fields.
        /// </summary>
        public class ConceptoEstadoDeCuentaCombustible
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string UUID = "UUID";
            public const string IdOperacion = "IdOperacion";
            public const string Identificador = "Identificador";
            public const string Fecha = "Fecha";
            public const string RFC = "RFC";
            public const string ClaveEstacion = "ClaveEstacion";
            /// <summary>
            /// TAR is a three-letter name whose value equals the identifier. It is used as it
            /// stands.
            /// </summary>
            public const string TAR = "TAR";
            public const string Cantidad = "Cantidad";
            public const string TipoCombustible = "TipoCombustible";
            public const string NoIdentificacion = "NoIdentificacion";
            public const string Unidad = "Unidad";
            public const string NombreCombustible = "NombreCombustible";
            public const string FolioOperacion = "FolioOperacion";
            public const string ValorUnitario = "ValorUnitario";
            public const string Importe = "Importe";
        }

        /// <summary>
        /// Names for a transferred tax on a fuel statement: the shared block plus IdOperacion,
        /// Impuesto, TasaOCuota and Importe, with no TipoFactor or Base.
        /// </summary>
        public class TrasladoEstadoDeCuentaCombustible
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string IdOperacion = "IdOperacion";
            public const string Impuesto = "Impuesto";
            public const string TasaOCuota = "TasaOCuota";
            public const string Importe = "Importe";
        }

        /// <summary>
        /// Names for a voucher statement header. After the shared block every value starts with a
        /// lower-case letter except UUID, so "total" here is not the same string as "Total"
        /// elsewhere.
        /// </summary>
        public class ValesDeDespensaENC
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string tipoOperacion = "tipoOperacion";
            public const string registroPatronal = "registroPatronal";
            public const string numeroDeCuenta = "numeroDeCuenta";
            public const string UUID = "UUID";
            public const string version = "version";
            public const string total = "total";
        }

        /// <summary>
        /// Names for a voucher line. It uses the same idDet-first layout as gComprobanteDET,
        /// without ULTIMOUSR, NUMDOCPADRE or BLQPADRE, and its own field values are lower-case or
        /// camel-case.
        /// </summary>
        public class ValesDeDespensaDET
        {
            public const string idDet = "idDet";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string CVE_ENC = "CVE_ENC";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string USUARIO = "USUARIO";
            public const string CONT_ENC = "CONT_ENC";
            public const string identificador = "identificador";
            public const string rfc = "rfc";
            public const string curp = "curp";
            public const string nombre = "nombre";
            public const string numSeguridadSocial = "numSeguridadSocial";
            public const string fecha = "fecha";
            public const string importe = "importe";
        }

        /// <summary>
        /// Names for a client catalog entry. Unlike the document groups, it has no shared
        /// eleven-name block and starts with Clave. Identity, address and contact names are
        /// followed by account, payment and tax-setting names.
        /// </summary>
        public class eClient
        {
            public const string Clave = "Clave";
            public const string RFC = "RFC";
            public const string NombreComercial = "NombreComercial";
            public const string RazonSocial = "RazonSocial";
            public const string Calle = "Calle";
            public const string NoExterior = "NoExterior";
            public const string NoInterior = "NoInterior";
            public const string Referencia = "Referencia";
            public const string Colonia = "Colonia";
            public const string Localidad = "Localidad";
            public const string Municipio = "Municipio";
            public const string Estado = "Estado";
            public const string Pais = "Pais";
            public const string Telefono = "Telefono";
            public const string Telefono2 = "Telefono2";
            public const string Fax = "Fax";
            public const string Web = "Web";
            public const string Observaciones = "Observaciones";
            public const string IdPais = "IdPais";
            public const string IdEstado = "IdEstado";
            public const string CodigoPostal = "CodigoPostal";
            public const string ParentId = "ParentId";
            public const string IsActive = "IsActive";
            public const string RFCType = "RFCType";
            public const string CoreBusinessId = "CoreBusinessId";
            public const string ExecutiveId = "ExecutiveId";
            public const string MarketSegmentId = "MarketSegmentId";
            public const string Email = "Email";
            public const string StatusId = "StatusId";
            /// <summary>
            /// The identifier and the value differ: ControlInterno yields "RefCliente". Look for
            /// "RefCliente" in data and mappings, not "ControlInterno".
            /// </summary>
            public const string ControlInterno = "RefCliente";
            public const string DiasCredito = "DiasCredito";
            public const string DescDepartamento = "DescDepartamento";
            public const string Departamento = "Departamento";
            public const string DescCtaContable = "DescCtaContable";
            public const string ClaveCliente = "ClaveCliente";
            public const string ClaveProveedor = "ClaveProveedor";
            public const string CveCtaContable = "CveCtaContable";
            public const string CveCtaContableExtra = "CveCtaContableExtra";
            public const string CveDeptoContableExtra = "CveDeptoContableExtra";
            public const string cxpFormaPago = "cxpFormaPago";
            public const string CtaDestSAT = "CtaDestSAT";
            public const string BancoDestNalSAT = "BancoDestNalSAT";
            public const string BancoDestExtranjeroSAT = "BancoDestExtranjeroSAT";
            public const string NumCtaPago = "NumCtaPago";
            public const string AgrupadorSAT = "AgrupadorSAT";
            public const string Grupo = "Grupo";
            public const string ResidenciaFiscal = "ResidenciaFiscal";
            public const string NumRegIdTrib = "NumRegIdTrib";
            public const string UsoCFDI = "UsoCFDI";
            public const string ValidaCtaContable = "ValidaCtaContable";
            public const string CveFlujoPagosClientes = "CveFlujoPagosClientes";
            public const string CveFlujoPagosProv = "CveFlujoPagosProv";
            public const string ValInterna = "ValInterna";
            public const string CveEjecutivo = "CveEjecutivo";
            public const string RegimenFiscalReceptor = "RegimenFiscalReceptor";
        }

        /// <summary>
        /// Names for a supplier catalog entry. Most of its values match eClient, but it has no
        /// ControlInterno, DiasCredito, department, client/supplier key, payment-flow or UsoCFDI
        /// names. Each constant is separate from eClient's even where the values match.
        /// </summary>
        public class eSupplier
        {
            public const string Clave = "Clave";
            public const string RFC = "RFC";
            public const string NombreComercial = "NombreComercial";
            public const string RazonSocial = "RazonSocial";
            public const string Calle = "Calle";
            public const string NoExterior = "NoExterior";
            public const string NoInterior = "NoInterior";
            public const string Referencia = "Referencia";
            public const string Colonia = "Colonia";
            public const string Localidad = "Localidad";
            public const string Municipio = "Municipio";
            public const string Estado = "Estado";
            public const string Pais = "Pais";
            public const string Telefono = "Telefono";
            public const string Telefono2 = "Telefono2";
            public const string Fax = "Fax";
            public const string Web = "Web";
            public const string IdPais = "IdPais";
            public const string IdEstado = "IdEstado";
            public const string CodigoPostal = "CodigoPostal";
            public const string ParentId = "ParentId";
            public const string IsActive = "IsActive";
            public const string RFCType = "RFCType";
            public const string CoreBusinessId = "CoreBusinessId";
            public const string ExecutiveId = "ExecutiveId";
            public const string MarketSegmentId = "MarketSegmentId";
            public const string Email = "Email";
            public const string CveCtaContable = "CveCtaContable";
            public const string CveCtaContableExtra = "CveCtaContableExtra";
            public const string CveDeptoContableExtra = "CveDeptoContableExtra";
            public const string Observaciones = "Observaciones";
            public const string ValInterna = "ValInterna";
            public const string RegimenFiscalReceptor = "RegimenFiscalReceptor";
        }

        /// <summary>
        /// Names for an employee catalog entry, with no shared block. Personal, contract, payroll
        /// and bank names are followed by EstatusMigracionEspirit and five upper-case CLAVE_ names.
        /// </summary>
        public class eEmployee
        {
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string Nombre = "Nombre";
            public const string RFCEmpresa = "RFCEmpresa";
            public const string RegistroPatronal = "RegistroPatronal";
            public const string Curp = "Curp";
            public const string NumSeguridadSocial = "NumSeguridadSocial";
            public const string FechaInicioRelLaboral = "FechaInicioRelLaboral";
            public const string Antiguedad = "Antiguedad";
            public const string TipoContrato = "TipoContrato";
            public const string Sindicalizado = "Sindicalizado";
            public const string TipoJornada = "TipoJornada";
            public const string TipoRegimen = "TipoRegimen";
            public const string NumEmpleado = "NumEmpleado";
            public const string Departamento = "Departamento";
            public const string Puesto = "Puesto";
            public const string RiesgoPuesto = "RiesgoPuesto";
            public const string PeriodicidadPago = "PeriodicidadPago";
            public const string MetodoDePago = "MetodoDePago";
            public const string Banco = "Banco";
            public const string CuentaBancaria = "CuentaBancaria";
            public const string SalarioBaseCotApor = "SalarioBaseCotApor";
            public const string SalarioDiarioIntegrado = "SalarioDiarioIntegrado";
            public const string ClaveEntFed = "ClaveEntFed";
            public const string AgrupadorSAT = "AgrupadorSAT";
            public const string EstatusMigracionEspirit = "EstatusMigracionEspirit";
            /// <summary>
            /// The five CLAVE_ values are upper-case with underscores, unlike the mixed-case names
            /// above them in the same group.
            /// </summary>
            public const string CLAVE_EMPRESA = "CLAVE_EMPRESA";
            public const string CLAVE_SUCURSAL = "CLAVE_SUCURSAL";
            public const string CLAVE_DEPARTAMENTO = "CLAVE_DEPARTAMENTO";
            public const string CLAVE_PUESTO = "CLAVE_PUESTO";
            public const string CLAVE_CENTROC = "CLAVE_CENTROC";
        }

        /// <summary>
        /// Names for a product catalog entry. Here the identifiers are English while the values are
        /// not: for example, Code yields "Clave", Price yields "ValorUnitario" and MeasureUnit
        /// yields "Medida". Always use the value when matching data.
        /// </summary>
        public class eProduct
        {
            public const string Code = "Clave";
            public const string Name = "Descripcion";
            public const string Description = "DescripcionLarga";
            public const string CategoryId = "IdCategoria";
            public const string Price = "ValorUnitario";
            public const string Taxes = "Impuesto";
            public const string CurrencyId = "IdMoneda";
            public const string BarCode = "CodigoProducto";
            public const string MeasureUnit = "Medida";
            public const string AccountNumber = "CveCtaContable";
            public const string PackingUnit = "Empaque";
            public const string Group1 = "Agrupacion1";
            public const string Group2 = "Agrupacion2";
            public const string PackingQuantity = "CanEmp";
            public const string MeasureUnitQuantity = "CanUM";
            public const string MinimumQuantity = "CantidadMinima";
            public const string MaximumQuantity = "CantidadMaxima";
            public const string Price2 = "PrecioDeVenta2";
            public const string Price3 = "PrecioDeVenta3";
            public const string Price4 = "PrecioDeVenta4";
            public const string Weight = "Peso";
            public const string ApplicableTaxes = "Impuestos";
            /// <summary>
            /// ApplicableTaxesMultId yields "Impuestos_multid", while impuesto_multid at the end of
            /// the group yields "impuesto_multid". They differ in the plural "s" and in case, so
            /// they are two distinct names.
            /// </summary>
            public const string ApplicableTaxesMultId = "Impuestos_multid";
            /// <summary>
            /// Several values are short or abbreviated and differ from their identifiers. For
            /// example, MonetaryStock yields "Exis_TeorC" and QuantityStock yields "Exis_TeorU".
            /// They are used exactly as written.
            /// </summary>
            public const string MonetaryStock = "Exis_TeorC";
            public const string QuantityStock = "Exis_TeorU";
            public const string LastEntryPrice = "Ult_Prec";
            public const string LastEntryDate = "fha_ent";
            public const string LastOutputPrice = "Ult_Prsa";
            public const string LastOutputDate = "fhaSal";
            public const string FactorConversion = "factor_con";
            public const string ClaveIngrediente = "Cve_Ingred";
            public const string RazonSocialProveedor = "RazonSocialProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string PrecioMinimo = "PrecioMinimo";
            public const string PrecioMaximo = "PrecioMaximo";
            public const string IEPS = "IEPS";
            public const string AfectaExistencia = "AfectaExistencia";
            public const string AgrupadorSAT = "AgrupadorSAT";
            public const string ClaveProdServ = "ClaveProdServ";
            public const string ClaveUnidad = "ClaveUnidad";
            public const string Descuento = "Descuento";
            public const string ValidaCtaContable = "ValidaCtaContable";
            public const string CostoFijo = "CostoFijo";
            public const string CuentaCompaq = "CuentaCompaq";
            public const string Esrecurrente = "Esrecurrente";
            public const string impuesto_multid = "impuesto_multid";
        }

        /// <summary>
        /// Declares the same identifiers with the same values, in the same order, as eProduct. It
        /// is still a separate set of constants, so a change to eProduct must be repeated here to
        /// keep the two the same.
        /// </summary>
        public class eProductSupplier
        {
            public const string Code = "Clave";
            public const string Name = "Descripcion";
            public const string Description = "DescripcionLarga";
            public const string CategoryId = "IdCategoria";
            public const string Price = "ValorUnitario";
            public const string Taxes = "Impuesto";
            public const string CurrencyId = "IdMoneda";
            public const string BarCode = "CodigoProducto";
            public const string MeasureUnit = "Medida";
            public const string AccountNumber = "CveCtaContable";
            public const string PackingUnit = "Empaque";
            public const string Group1 = "Agrupacion1";
            public const string Group2 = "Agrupacion2";
            public const string PackingQuantity = "CanEmp";
            public const string MeasureUnitQuantity = "CanUM";
            public const string MinimumQuantity = "CantidadMinima";
            public const string MaximumQuantity = "CantidadMaxima";
            public const string Price2 = "PrecioDeVenta2";
            public const string Price3 = "PrecioDeVenta3";
            public const string Price4 = "PrecioDeVenta4";
            public const string Weight = "Peso";
            public const string ApplicableTaxes = "Impuestos";
            public const string ApplicableTaxesMultId = "Impuestos_multid";
            public const string MonetaryStock = "Exis_TeorC";
            public const string QuantityStock = "Exis_TeorU";
            public const string LastEntryPrice = "Ult_Prec";
            public const string LastEntryDate = "fha_ent";
            public const string LastOutputPrice = "Ult_Prsa";
            public const string LastOutputDate = "fhaSal";
            public const string FactorConversion = "factor_con";
            public const string ClaveIngrediente = "Cve_Ingred";
            public const string RazonSocialProveedor = "RazonSocialProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string PrecioMinimo = "PrecioMinimo";
            public const string PrecioMaximo = "PrecioMaximo";
            public const string IEPS = "IEPS";
            public const string AfectaExistencia = "AfectaExistencia";
            public const string AgrupadorSAT = "AgrupadorSAT";
            public const string ClaveProdServ = "ClaveProdServ";
            public const string ClaveUnidad = "ClaveUnidad";
            public const string Descuento = "Descuento";
            public const string ValidaCtaContable = "ValidaCtaContable";
            public const string CostoFijo = "CostoFijo";
            public const string CuentaCompaq = "CuentaCompaq";
            public const string Esrecurrente = "Esrecurrente";
            public const string impuesto_multid = "impuesto_multid";
        }

        /// <summary>
        /// A third copy of the eProduct list, with identical identifiers and values. Like
        /// eProductSupplier, it changes only when edited directly.
        /// </summary>
        public class eProductEmployee
        {
            public const string Code = "Clave";
            public const string Name = "Descripcion";
            public const string Description = "DescripcionLarga";
            public const string CategoryId = "IdCategoria";
            public const string Price = "ValorUnitario";
            public const string Taxes = "Impuesto";
            public const string CurrencyId = "IdMoneda";
            public const string BarCode = "CodigoProducto";
            public const string MeasureUnit = "Medida";
            public const string AccountNumber = "CveCtaContable";
            public const string PackingUnit = "Empaque";
            public const string Group1 = "Agrupacion1";
            public const string Group2 = "Agrupacion2";
            public const string PackingQuantity = "CanEmp";
            public const string MeasureUnitQuantity = "CanUM";
            public const string MinimumQuantity = "CantidadMinima";
            public const string MaximumQuantity = "CantidadMaxima";
            public const string Price2 = "PrecioDeVenta2";
            public const string Price3 = "PrecioDeVenta3";
            public const string Price4 = "PrecioDeVenta4";
            public const string Weight = "Peso";
            public const string ApplicableTaxes = "Impuestos";
            public const string ApplicableTaxesMultId = "Impuestos_multid";
            public const string MonetaryStock = "Exis_TeorC";
            public const string QuantityStock = "Exis_TeorU";
            public const string LastEntryPrice = "Ult_Prec";
            public const string LastEntryDate = "fha_ent";
            public const string LastOutputPrice = "Ult_Prsa";
            public const string LastOutputDate = "fhaSal";
            public const string FactorConversion = "factor_con";
            public const string ClaveIngrediente = "Cve_Ingred";
            public const string RazonSocialProveedor = "RazonSocialProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string PrecioMinimo = "PrecioMinimo";
            public const string PrecioMaximo = "PrecioMaximo";
            public const string IEPS = "IEPS";
            public const string AfectaExistencia = "AfectaExistencia";
            public const string AgrupadorSAT = "AgrupadorSAT";
            public const string ClaveProdServ = "ClaveProdServ";
            public const string ClaveUnidad = "ClaveUnidad";
            public const string Descuento = "Descuento";
            public const string ValidaCtaContable = "ValidaCtaContable";
            public const string CostoFijo = "CostoFijo";
            public const string CuentaCompaq = "CuentaCompaq";
            public const string Esrecurrente = "Esrecurrente";
            public const string impuesto_multid = "impuesto_multid";
        }
        
        /// <summary>
        /// Five names with no shared block: Book, TableTemp, Fields, FieldsKey and Overwrite. Each
        /// identifier equals its value.
        /// </summary>
        public class AditionalBooksMaster
        {
            public const string Book = "Book";
            public const string TableTemp = "TableTemp";
            public const string Fields = "Fields";
            public const string FieldsKey = "FieldsKey";
            public const string Overwrite = "Overwrite";
        }

        /// <summary>
        /// Names for a failed-import record: the shared block plus UUID, Path, DateImport, the
        /// content name and ErrorMessage.
        /// </summary>
        public class FailImport
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string UUID = "UUID";
            public const string Path = "Path";
            public const string DateImport = "DateImport";
            /// <summary>
            /// The identifier and the value differ: XmlContent yields "Content", not "XmlContent".
            /// </summary>
            public const string XmlContent = "Content";
            public const string ErrorMessage = "ErrorMessage";
        }

        /// <summary>
        /// Four names with no shared block: UUID, IdMaestra, Resultado and FileName. "IdMaestra" is
        /// spelled differently from the "IdgMaestra" used elsewhere.
        /// </summary>
        public class ResumenImport
        {
            public const string UUID = "UUID";
            public const string IdMaestra = "IdMaestra";
            public const string Resultado = "Resultado";
            public const string FileName = "FileName";
        }

        /// <summary>
        /// Names for a local-tax summary: the shared block plus Version, IdgMaestra,
        /// TotaldeTraslados and TotaldeRetenciones. The two totals names use a lower-case "de".
        /// </summary>
        public class ImpuestosLocales
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string Version = "Version";
            public const string IdgMaestra = "IdgMaestra";
            public const string TotaldeTraslados = "TotaldeTraslados";
            public const string TotaldeRetenciones = "TotaldeRetenciones";
        }

        /// <summary>
        /// Names for a transferred local tax. IdgMaestra and IdImpuestoLocal are link names, with
        /// TasadeTraslado, Importe and TextAlias as fields.
        /// </summary>
        public class ImpuestosTrasladosLocales
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string ImpLocTrasladado = "ImpLocTrasladado";
            public const string IdgMaestra = "IdgMaestra";
            public const string IdImpuestoLocal = "IdImpuestoLocal";
            public const string TasadeTraslado = "TasadeTraslado";
            public const string Importe = "Importe";
            /// <summary>
            /// TextAlias has the same value as ImpuestosRetencionesLocales.TextAlias.
            /// </summary>
            public const string TextAlias = "TextAlias";
        }

        /// <summary>
        /// Mirrors ImpuestosTrasladosLocales, but with "ImpLocRetenido" and "TasadeRetencion" in
        /// place of the transferred names.
        /// </summary>
        public class ImpuestosRetencionesLocales
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string ImpLocRetenido = "ImpLocRetenido";
            public const string IdgMaestra = "IdgMaestra";
            public const string IdImpuestoLocal = "IdImpuestoLocal";
            public const string TasadeRetencion = "TasadeRetencion";
            public const string Importe = "Importe";
            public const string TextAlias = "TextAlias";
        }

        /// <summary>
        /// Names for a currency-operation record: the shared block plus IdOperacion, UUID,
        /// TipoDeOperacion and Version. "TipoDeOperacion" differs in spelling from "TipoOperacion"
        /// in ComercioExterior and the fuel header.
        /// </summary>
        public class Divisas
        {
            public const string CVE_ENC = "CVE_ENC";
            public const string CVE_BLOQ = "CVE_BLOQ";
            public const string FHA_ALTA = "FHA_ALTA";
            public const string NUM_DOC = "NUM_DOC";
            public const string FHA_CAMBIO = "FHA_CAMBIO";
            public const string USUARIO = "USUARIO";
            public const string ULTIMOUSR = "ULTIMOUSR";
            public const string ACTUALIZADO = "ACTUALIZADO";
            public const string NUMDOCPADRE = "NUMDOCPADRE";
            public const string BLQPADRE = "BLQPADRE";
            public const string CONT_ENC = "CONT_ENC";
            public const string IdOperacion = "IdOperacion";
            public const string UUID = "UUID";
            public const string TipoDeOperacion = "TipoDeOperacion";
            public const string Version = "Version";
        }
    }
}
