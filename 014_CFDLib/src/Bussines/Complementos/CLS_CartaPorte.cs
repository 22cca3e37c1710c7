/*
 * Reads an invoice XML string and maps its transport complement (Carta Porte) into entity objects,
 * with one entity family for each complement namespace: 1.0, 2.0, 3.0 and 3.1. GetVersion finds
 * the Complemento element under either the cfdi 3 or the cfdi 4 namespace and reports which Carta
 * Porte namespace holds a CartaPorte child. GetCartaPorte then calls the matching version reader
 * and stores the result in one slot of a CLS_CartaPorte_Info. Each version reader parses the XML
 * again and walks Ubicaciones, Mercancias and FiguraTransporte (and RegimenesAduaneros in 3.1)
 * through private helpers. Every value goes through the three GetAttributeValue helpers, which
 * turn a missing or unparsable attribute into an empty string or zero instead of failing. The only
 * state the methods share is the set of XNamespace fields, which no method here reassigns, and
 * each method rethrows failures as a new Exception whose message starts with its own name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.CartaPorte;
using System.Xml.Linq;

namespace CFDLib.Bussines.Complementos
{
    /// <summary>
    /// Holds no data except the namespace fields. Each public reader takes the whole invoice XML as
    /// a string and parses it itself, so calls do not depend on one another and can come in any
    /// order.
    /// </summary>
    public class CLS_CartaPorte
    {
        //Namespaces
        XNamespace cfdi = "http://www.sat.gob.mx/cfd/3";
        /// <summary>
        /// Fallback namespace for the Complemento element. Every reader looks under cfdi first and
        /// uses this one only when that lookup returns null, so a document that has Complemento in
        /// both namespaces is read from the cfdi 3 one.
        /// </summary>
        XNamespace cfdi4 = "http://www.sat.gob.mx/cfd/4";
        /// <summary>
        /// Namespace of the 1.0 complement. GetVersion tests it before the others, so a Complemento
        /// that holds CartaPorte elements of several versions is reported as 1.0.
        /// </summary>
        XNamespace cartaporte = "http://www.sat.gob.mx/CartaPorte";
        /// <summary>
        /// Namespace of the 2.0 complement. It also qualifies every child lookup in GetCartaPorte20
        /// and its helpers, so children written in another namespace are not found there and their
        /// properties keep their defaults.
        /// </summary>
        XNamespace cartaporte20 = "http://www.sat.gob.mx/CartaPorte20";
        /// <summary>
        /// Namespace of the 3.0 complement. Its readers build the CartaPorte30 entity types, and
        /// every element name they look up is qualified with this namespace.
        /// </summary>
        XNamespace cartaporte30 = "http://www.sat.gob.mx/CartaPorte30";
        /// <summary>
        /// Namespace of the 3.1 complement. GetVersion checks it last, so it is reported only when
        /// none of the older namespaces has a CartaPorte under Complemento.
        /// </summary>
        XNamespace cartaporte31 = "http://www.sat.gob.mx/CartaPorte31";

        #region Functions
        /// <summary>
        /// Dispatches on the detected version. The XML is parsed once by GetVersion and once more
        /// by the chosen reader. Only the slot that matches the version is filled, and the other
        /// three keep whatever the CLS_CartaPorte_Info constructor sets. Returns null when no Carta
        /// Porte complement is found, for example when the invoice has no Complemento or carries
        /// only other complements.
        /// </summary>
        public CLS_CartaPorte_Info GetCartaPorte(string xml)
        {
            try
            {
                // Created before the version is known because the version string is stored on it
                // and then decides whether the object is returned at all.
                CLS_CartaPorte_Info csCOMPL_CartaPorte_Info = new CLS_CartaPorte_Info();
                // GetVersion returns only "1.0", "2.0", "3.0", "3.1" or an empty string. A
                // malformed document throws inside GetVersion and reaches the catch below before
                // any reader runs.
                csCOMPL_CartaPorte_Info.Version = GetVersion(xml);

                // The case labels must match GetVersion's strings exactly. Supporting another
                // version needs a namespace check in GetVersion, a case here and a slot on the
                // info object.
                switch (csCOMPL_CartaPorte_Info.Version)
                {
                    case "1.0":
                        csCOMPL_CartaPorte_Info.CartaPorte10 = GetCartaPorte10(xml);
                        break;
                    case "2.0":
                        csCOMPL_CartaPorte_Info.CartaPorte20 = GetCartaPorte20(xml);
                        break;
                    case "3.0":
                        csCOMPL_CartaPorte_Info.CartaPorte30 = GetCartaPorte30(xml);
                        break;
                    case "3.1":
                        csCOMPL_CartaPorte_Info.CartaPorte31 = GetCartaPorte31(xml);
                        break;
                    // Taken only for the empty string, since GetVersion returns nothing else. The
                    // info object then carries no complement and is dropped by the check below.
                    default:
                        break;
                }

                // An empty Version means no complement was found, so the caller gets null instead
                // of an info object with every slot empty.
                if (!string.IsNullOrWhiteSpace(csCOMPL_CartaPorte_Info.Version))
                {
                    return csCOMPL_CartaPorte_Info;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                // Wraps any failure, including a parse error raised in GetVersion, in a new
                // Exception whose message starts with "GetCartaPorte: ". Only the message text is
                // carried over; the inner exception object is not attached.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads the 1.0 complement. Returns null when the invoice has no Complemento or no
        /// CartaPorte in the 1.0 namespace, so it can be called on any invoice, not only on ones
        /// that GetVersion reported as 1.0.
        /// </summary>
        public CFDLib.Entities.Complementos.CartaPorte.CartaPorte GetCartaPorte10(string xml)
        {
            try
            {
                // Stays null unless a 1.0 CartaPorte element is found below; that null is the
                // method's result when there is no complement.
                CFDLib.Entities.Complementos.CartaPorte.CartaPorte csCartaPorte = null;

                XElement doc_FiscXml;
                XElement ele_Complemento;

                // The inner try turns a parse failure into a message that includes the whole
                // exception text (ex itself, not ex.Message). The outer catch then adds its own
                // prefix to that message.
                try
                {
                    doc_FiscXml = XElement.Parse(xml);
                }
                catch (Exception ex)
                {
                    // Concatenating ex calls its ToString, so the message carries the exception
                    // type and its stack text as well as the description.
                    throw new Exception("No fue posible obtener el elemento. Verificar el XML: " + ex);
                }

                // The parsed root is expected to be the invoice element itself, so Complemento is
                // looked up only as a direct child, in the cfdi 3 namespace first.
                ele_Complemento = doc_FiscXml.Element(cfdi + "Complemento");

                // Element returns null instead of throwing, so the fallback runs whenever the cfdi
                // 3 lookup misses, including documents with no Complemento at all.
                if (ele_Complemento == null)//CFDI40
                {
                    ele_Complemento = doc_FiscXml.Element(cfdi4 + "Complemento");
                }

                // With neither namespace matching, the method skips straight to returning null.
                if (ele_Complemento != null)
                {
                    // Element returns the first match only, so a second 1.0 CartaPorte under the
                    // same Complemento is not read.
                    XElement ele_cartaPortee = ele_Complemento.Element(cartaporte + "CartaPorte");

                    if (ele_cartaPortee != null)
                    {
                        csCartaPorte = new CFDLib.Entities.Complementos.CartaPorte.CartaPorte();
                        // The Version attribute is copied as written. A missing attribute gives an
                        // empty string, never null.
                        csCartaPorte.Version = GetAttributeValueStr(ele_cartaPortee, "Version");

                        // Guarded so that a missing TranspInternac leaves the property at its
                        // default. Otherwise both sides are upper-cased before comparing: "Sí" or
                        // "SÍ" maps to Sí, and any other non-blank text, such as "No" or "X", maps
                        // to No.
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "TranspInternac")))
                            csCartaPorte.TranspInternac = ((GetAttributeValueStr(ele_cartaPortee, "TranspInternac").ToUpper() == CartaPorteTranspInternac.Sí.ToString().ToUpper()) ? CartaPorteTranspInternac.Sí : CartaPorteTranspInternac.No);
                        // Same two-way mapping for EntradaSalidaMerc: "Entrada" in any letter case
                        // gives Entrada and any other non-blank value gives Salida. When the
                        // attribute is blank, both the value and its Specified flag stay
                        // untouched.
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc")))
                        {
                            csCartaPorte.EntradaSalidaMerc = ((GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc").ToUpper() == CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper()) ? CartaPorteEntradaSalidaMerc.Entrada : CartaPorteEntradaSalidaMerc.Salida);
                            csCartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(csCartaPorte.EntradaSalidaMerc.ToString()) ? false : true;
                        }

                        // Copied as text; an empty string stands for an absent attribute.
                        csCartaPorte.ViaEntradaSalida = GetAttributeValueStr(ele_cartaPortee, "ViaEntradaSalida");
                        // A missing or unparsable distance reads as zero, for example
                        // TotalDistRec="abc" gives 0.
                        csCartaPorte.TotalDistRec = GetAttributeValueDecimal(ele_cartaPortee, "TotalDistRec");
                        // The Specified flag follows the value: TotalDistRec="120.5" sets it to
                        // true, while "0", a missing attribute or unparsable text all leave it
                        // false. A written zero therefore cannot be told apart from an absent one.
                        csCartaPorte.TotalDistRecSpecified = (csCartaPorte.TotalDistRec > decimal.Zero) ? true : false;

                        // Each section is read only if its element exists; otherwise the matching
                        // property keeps its default.
                        XElement ele_Ubicaciones = ele_cartaPortee.Element(cartaporte + "Ubicaciones");
                        if (ele_Ubicaciones != null)
                        {
                            // The helper returns a List, which is turned into the array the entity
                            // exposes. An Ubicaciones element with no children gives an empty
                            // array, not null.
                            csCartaPorte.Ubicaciones = GetCartaPorteUbicacion(ele_Ubicaciones).ToArray();
                        }

                        XElement ele_Mercancias = ele_cartaPortee.Element(cartaporte + "Mercancias");
                        if (ele_Mercancias != null)
                        {
                            // In 1.0, Mercancias is a single object rather than an array.
                            csCartaPorte.Mercancias = GetCartaPorteMercancias(ele_Mercancias);
                        }

                        XElement ele_FiguraTransporte = ele_cartaPortee.Element(cartaporte + "FiguraTransporte");
                        if (ele_FiguraTransporte != null)
                        {
                            // In 1.0, FiguraTransporte is one object holding typed lists; the
                            // later readers build a list of TiposFigura instead.
                            csCartaPorte.FiguraTransporte = GetFiguraTransporte(ele_FiguraTransporte);
                        }
                    }
                }

                // Null here means the XML parsed but has no 1.0 complement.
                return csCartaPorte;
            }
            catch (Exception ex)
            {
                // Errors from the helpers already carry their own method name, so a nested failure
                // reads like "GetCartaPorte: GetCartaPorteMercancias: ..."; this catch adds the
                // outer prefix.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds one entry for each child node of Ubicaciones, in document order. Each entry can
        /// carry an Origen, a Destino and a Domicilio, read from the children of those names in the
        /// 1.0 namespace; any that are absent stay null.
        /// </summary>
        private List<CartaPorteUbicacion> GetCartaPorteUbicacion(XElement doc_Ubicaciones)
        {
            try
            {
                List<CartaPorteUbicacion> csUbicaciones = new List<CartaPorteUbicacion>();

                // Iterates Nodes() rather than Elements(), so each child node is parsed again
                // below. With default parsing, insignificant whitespace is not kept as nodes, but
                // a comment child would fail XElement.Parse and end in the catch.
                foreach (XNode item in doc_Ubicaciones.Nodes())
                {
                    CartaPorteUbicacion csUbicacion = new CartaPorteUbicacion();
                    // Serialising the node and parsing it back gives a standalone element whose
                    // element names keep their namespace, so the cartaporte-qualified lookups
                    // below still match.
                    XElement doc_Ubicacion = XElement.Parse(item.ToString());
                    csUbicacion.TipoEstacion = GetAttributeValueStr(doc_Ubicacion, "TipoEstacion");
                    // DistanciaRecorrida is read from the Ubicacion itself, not from its Origen or
                    // Destino children.
                    csUbicacion.DistanciaRecorrida = GetAttributeValueDecimal(doc_Ubicacion, "DistanciaRecorrida");
                    // DistanciaRecorrida="0" or an absent attribute leaves the flag false, the
                    // same rule as TotalDistRec.
                    csUbicacion.DistanciaRecorridaSpecified = (csUbicacion.DistanciaRecorrida > decimal.Zero) ? true : false;

                    // All three children are looked up once, by first match; repeated Origen or
                    // Destino children are not read.
                    XElement ele_Origen = doc_Ubicacion.Element(cartaporte + "Origen");
                    XElement ele_Destino = doc_Ubicacion.Element(cartaporte + "Destino");
                    XElement ele_Domicilio = doc_Ubicacion.Element(cartaporte + "Domicilio");

                    // Origen and Destino are optional and read independently, so an entry that has
                    // both gets both.
                    if (ele_Origen != null)
                    {
                        CartaPorteUbicacionOrigen csUbicaOrigen = new CartaPorteUbicacionOrigen();
                        // Read as an XAttribute rather than through GetAttributeValueStr so that
                        // the attribute's presence, not its content, decides the Specified flag.
                        XAttribute att_NavegacionTrafico = ele_Origen.Attribute("NavegacionTrafico");

                        csUbicaOrigen.IDOrigen = GetAttributeValueStr(ele_Origen, "IDOrigen");
                        csUbicaOrigen.RFCRemitente = GetAttributeValueStr(ele_Origen, "RFCRemitente");
                        csUbicaOrigen.NombreRemitente = GetAttributeValueStr(ele_Origen, "NombreRemitente");
                        csUbicaOrigen.NumRegIdTrib = GetAttributeValueStr(ele_Origen, "NumRegIdTrib");
                        csUbicaOrigen.ResidenciaFiscal = GetAttributeValueStr(ele_Origen, "ResidenciaFiscal");
                        csUbicaOrigen.NumEstacion = GetAttributeValueStr(ele_Origen, "NumEstacion");
                        csUbicaOrigen.NombreEstacion = GetAttributeValueStr(ele_Origen, "NombreEstacion");
                        // A present but empty NavegacionTrafico still sets the flag: "" does not
                        // match "ALTURA", so it maps to Autotransporte with Specified set to true.
                        if (att_NavegacionTrafico != null)
                        {
                            // Case-insensitive through ToUpper: "altura" maps to Altura, and any
                            // other value maps to Autotransporte.
                            csUbicaOrigen.NavegacionTrafico = ((att_NavegacionTrafico.Value.ToString().ToUpper() == CartaPorteUbicacionOrigenNavegacionTrafico.Altura.ToString().ToUpper()) ? CartaPorteUbicacionOrigenNavegacionTrafico.Altura : CartaPorteUbicacionOrigenNavegacionTrafico.Autotransporte);
                            csUbicaOrigen.NavegacionTraficoSpecified = true;
                        }
                        else
                        {
                            // When the attribute is absent, the enum keeps its default and the
                            // flag marks it as not given.
                            csUbicaOrigen.NavegacionTraficoSpecified = false;
                        }
                        // The date-time is kept as the raw attribute text; it is not parsed or
                        // format-checked here.
                        csUbicaOrigen.FechaHoraSalida = GetAttributeValueStr(ele_Origen, "FechaHoraSalida");
                        csUbicacion.Origen = csUbicaOrigen;
                    }

                    // Destino mirrors Origen, with its own attribute names and its own enum type.
                    if (ele_Destino != null)
                    {
                        CartaPorteUbicacionDestino csUbicaDestino = new CartaPorteUbicacionDestino();
                        // Kept as an XAttribute for the same reason as in the Origen branch:
                        // presence alone sets the flag.
                        XAttribute att_NavegacionTrafico = ele_Destino.Attribute("NavegacionTrafico");

                        csUbicaDestino.IDDestino = GetAttributeValueStr(ele_Destino, "IDDestino");
                        csUbicaDestino.RFCDestinatario = GetAttributeValueStr(ele_Destino, "RFCDestinatario");
                        csUbicaDestino.NombreDestinatario = GetAttributeValueStr(ele_Destino, "NombreDestinatario");
                        csUbicaDestino.NumRegIdTrib = GetAttributeValueStr(ele_Destino, "NumRegIdTrib");
                        csUbicaDestino.ResidenciaFiscal = GetAttributeValueStr(ele_Destino, "ResidenciaFiscal");
                        csUbicaDestino.NumEstacion = GetAttributeValueStr(ele_Destino, "NumEstacion");
                        csUbicaDestino.NombreEstacion = GetAttributeValueStr(ele_Destino, "NombreEstacion");
                        // Same presence rule as for Origen: "Altura" in any case gives Altura, any
                        // other text including empty gives Autotransporte, and Specified is true.
                        if (att_NavegacionTrafico != null)
                        {
                            csUbicaDestino.NavegacionTrafico = ((att_NavegacionTrafico.Value.ToString().ToUpper() == CartaPorteUbicacionDestinoNavegacionTrafico.Altura.ToString().ToUpper()) ? CartaPorteUbicacionDestinoNavegacionTrafico.Altura : CartaPorteUbicacionDestinoNavegacionTrafico.Autotransporte);
                            csUbicaDestino.NavegacionTraficoSpecified = true;
                        }
                        else
                        {
                            csUbicaDestino.NavegacionTraficoSpecified = false;
                        }
                        // The scheduled arrival is copied as text without parsing.
                        csUbicaDestino.FechaHoraProgLlegada = GetAttributeValueStr(ele_Destino, "FechaHoraProgLlegada");

                        csUbicacion.Destino = csUbicaDestino;
                    }

                    // All ten address fields are strings, so a missing one becomes an empty
                    // string, not null.
                    if (ele_Domicilio != null)
                    {
                        CartaPorteUbicacionDomicilio csUbicaDomicilio = new CartaPorteUbicacionDomicilio();
                        csUbicaDomicilio.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                        csUbicaDomicilio.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                        csUbicaDomicilio.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                        csUbicaDomicilio.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                        csUbicaDomicilio.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                        csUbicaDomicilio.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                        csUbicaDomicilio.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                        csUbicaDomicilio.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                        csUbicaDomicilio.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                        csUbicaDomicilio.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                        csUbicacion.Domicilio = csUbicaDomicilio;
                    }

                    // Added even when it has no Origen, Destino or Domicilio, so the output count
                    // equals the number of child nodes.
                    csUbicaciones.Add(csUbicacion);
                }
                return csUbicaciones;
            }
            catch (Exception ex)
            {
                // Only the message survives; the original exception type and stack are not kept on
                // the new exception.
                throw new Exception("GetCartaPorteUbicacion: " + ex.Message);
            }
        }

        /// <summary>
        /// Maps the 1.0 Mercancias element: the totals from its own attributes, one object for each
        /// Mercancia child, and at most one object per transport mode. The direct children are
        /// captured once and filtered by exact qualified name for each kind, so unknown children
        /// are ignored and order among different kinds does not matter.
        /// </summary>
        private CartaPorteMercancias GetCartaPorteMercancias(XElement doc_Mercancias)
        {
            try
            {
                CartaPorteMercancias csMercancias = new CartaPorteMercancias();
                List<CartaPorteMercanciasMercancia> csMercs = new List<CartaPorteMercanciasMercancia>();
                // Weights and counts go through the numeric helpers, so a missing or malformed
                // PesoBrutoTotal reads as 0.
                csMercancias.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                csMercancias.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                csMercancias.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                // NumTotalMercancias is stored as read and is not compared with the number of
                // Mercancia children found below.
                csMercancias.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                // CargoPorTasacion gets no Specified flag here; zero and absent look the same.
                csMercancias.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");
                // Both weight flags follow the greater-than-zero rule: PesoBrutoTotal="1500.25"
                // sets true, "0" sets false.
                csMercancias.PesoBrutoTotalSpecified = (csMercancias.PesoBrutoTotal > decimal.Zero) ? true : false;
                csMercancias.PesoNetoTotalSpecified = (csMercancias.PesoNetoTotal > decimal.Zero) ? true : false;

                // Snapshot of the direct children; every later FindAll in this method filters this
                // same array.
                XElement[] eles_Child = doc_Mercancias.Elements().ToArray();

                // Array.FindAll keeps document order, so the resulting Mercancia array matches the
                // order in the XML.
                foreach (XElement item in Array.FindAll(eles_Child, x => x.Name == cartaporte + "Mercancia"))
                {
                    CartaPorteMercanciasMercancia csMerc = new CartaPorteMercanciasMercancia();

                    csMerc.BienesTransp = GetAttributeValueStr(item, "BienesTransp");
                    csMerc.ClaveSTCC = GetAttributeValueStr(item, "ClaveSTCC");
                    csMerc.Descripcion = GetAttributeValueStr(item, "Descripcion");
                    // Cantidad of "2.5" becomes 2.5m; "" or "dos" becomes 0 and, through the flag
                    // set further down, is marked as not given.
                    csMerc.Cantidad = GetAttributeValueDecimal(item, "Cantidad");
                    csMerc.ClaveUnidad = GetAttributeValueStr(item, "ClaveUnidad");
                    csMerc.Unidad = GetAttributeValueStr(item, "Unidad");
                    csMerc.Dimensiones = GetAttributeValueStr(item, "Dimensiones");
                    // A blank or missing MaterialPeligroso leaves both the value and its flag at
                    // their defaults.
                    if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(item, "MaterialPeligroso")))
                    {
                        // Compared upper-cased against the enum name: "sí" maps to Sí, and any
                        // other non-blank value, such as "No", maps to No.
                        csMerc.MaterialPeligroso = ((GetAttributeValueStr(item, "MaterialPeligroso").ToUpper() == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper()) ? CartaPorteMercanciasMercanciaMaterialPeligroso.Sí : CartaPorteMercanciasMercanciaMaterialPeligroso.No);
                        csMerc.MaterialPeligrosoSpecified = (string.IsNullOrWhiteSpace(csMerc.MaterialPeligroso.ToString()) ? false : true);
                    }
                    // The hazardous-material key and packaging fields are read whether or not
                    // MaterialPeligroso was given.
                    csMerc.CveMaterialPeligroso = GetAttributeValueStr(item, "CveMaterialPeligroso");
                    csMerc.Embalaje = GetAttributeValueStr(item, "Embalaje");
                    csMerc.DescripEmbalaje = GetAttributeValueStr(item, "DescripEmbalaje");
                    // PesoEnKg and ValorMercancia get no flags here; their zero default stands for
                    // absent or unparsable text.
                    csMerc.PesoEnKg = GetAttributeValueDecimal(item, "PesoEnKg");
                    csMerc.ValorMercancia = GetAttributeValueDecimal(item, "ValorMercancia");
                    csMerc.Moneda = GetAttributeValueStr(item, "Moneda");
                    csMerc.FraccionArancelaria = GetAttributeValueStr(item, "FraccionArancelaria");
                    csMerc.UUIDComercioExt = GetAttributeValueStr(item, "UUIDComercioExt");
                    // The Cantidad flag is true only for a positive quantity: 3 gives true, 0 or
                    // -1 gives false.
                    csMerc.CantidadSpecified = (csMerc.Cantidad > decimal.Zero) ? true : false;

                    // Per-item snapshot of children, used for the CantidadTransporta filter.
                    XElement[] eles_Mercancia = item.Elements().ToArray();

                    // Matches only direct children named CantidadTransporta in the 1.0 namespace.
                    XElement[] eles_CantidadTransporta = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte + "CantidadTransporta");

                    // The array property is assigned only when at least one CantidadTransporta
                    // exists; otherwise it stays null rather than empty.
                    if (eles_CantidadTransporta.Length > 0)
                    {
                        List<CartaPorteMercanciasMercanciaCantidadTransporta> csCantTransps = new List<CartaPorteMercanciasMercanciaCantidadTransporta>();

                        foreach (XElement item_CantTransp in eles_CantidadTransporta)
                        {
                            CartaPorteMercanciasMercanciaCantidadTransporta csCantTransp = new CartaPorteMercanciasMercanciaCantidadTransporta();

                            // Each CantidadTransporta pairs a quantity with origin and destination
                            // IDs kept as text; nothing here checks the IDs against the Ubicacion
                            // entries.
                            csCantTransp.Cantidad = GetAttributeValueDecimal(item_CantTransp, "Cantidad");
                            csCantTransp.IDOrigen = GetAttributeValueStr(item_CantTransp, "IDOrigen");
                            csCantTransp.IDDestino = GetAttributeValueStr(item_CantTransp, "IDDestino");
                            csCantTransp.CvesTransporte = GetAttributeValueStr(item_CantTransp, "CvesTransporte");

                            csCantTransps.Add(csCantTransp);
                        }

                        csMerc.CantidadTransporta = csCantTransps.ToArray();
                    }

                    // Only the first DetalleMercancia child is read.
                    XElement ele_DetalleMercancia = item.Element(cartaporte + "DetalleMercancia");

                    if (ele_DetalleMercancia != null)
                    {
                        CartaPorteMercanciasMercanciaDetalleMercancia csDetalle = new CartaPorteMercanciasMercanciaDetalleMercancia();

                        csDetalle.UnidadPeso = GetAttributeValueStr(ele_DetalleMercancia, "UnidadPeso");
                        csDetalle.PesoBruto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoBruto");
                        csDetalle.PesoNeto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoNeto");
                        csDetalle.PesoTara = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoTara");
                        // NumPiezas "12" gives 12; "12.5" fails the integer conversion and reads
                        // as 0.
                        csDetalle.NumPiezas = GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas");
                        // The attribute is read a second time through the same helper; the flag is
                        // true only for a positive count, so "0", "abc" or absence all give false.
                        csDetalle.NumPiezasSpecified = (GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas") > 0) ? true : false;
                        csMerc.DetalleMercancia = csDetalle;
                    }

                    csMercs.Add(csMerc);
                }
                // Assigned even when no Mercancia child exists, so Mercancia is an empty array
                // rather than null in that case.
                csMercancias.Mercancia = csMercs.ToArray();

                // Each transport-mode block is filled only when exactly one child of that name
                // exists; zero, two or more leave the property null.
                XElement[] ele_AutotranspFeds = Array.FindAll(eles_Child, x => x.Name == cartaporte + "AutotransporteFederal");

                // With two AutotransporteFederal children, for example, neither is read and
                // AutotransporteFederal stays null.
                if (ele_AutotranspFeds.Length == 1)
                {
                    CartaPorteMercanciasAutotransporteFederal csAutotransp = new CartaPorteMercanciasAutotransporteFederal();
                    csAutotransp.PermSCT = GetAttributeValueStr(ele_AutotranspFeds[0], "PermSCT");
                    csAutotransp.NumPermisoSCT = GetAttributeValueStr(ele_AutotranspFeds[0], "NumPermisoSCT");
                    csAutotransp.NombreAseg = GetAttributeValueStr(ele_AutotranspFeds[0], "NombreAseg");
                    csAutotransp.NumPolizaSeguro = GetAttributeValueStr(ele_AutotranspFeds[0], "NumPolizaSeguro");

                    // Vehicle identification is optional; when absent, IdentificacionVehicular
                    // stays null.
                    XElement ele_IdVehicular = ele_AutotranspFeds[0].Element(cartaporte + "IdentificacionVehicular");

                    if (ele_IdVehicular != null)
                    {
                        CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular csIdVehicular = new CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular();
                        csIdVehicular.ConfigVehicular = GetAttributeValueStr(ele_IdVehicular, "ConfigVehicular");
                        csIdVehicular.PlacaVM = GetAttributeValueStr(ele_IdVehicular, "PlacaVM");
                        // AnioModeloVM "2019" gives 2019; a non-integer such as "2019.0" fails
                        // Convert.ToInt32 and reads as 0.
                        csIdVehicular.AnioModeloVM = GetAttributeValueInt(ele_IdVehicular, "AnioModeloVM");
                        csAutotransp.IdentificacionVehicular = csIdVehicular;
                    }

                    // Each Remolque child of the Remolques element becomes one trailer entry
                    // carrying its own SubTipoRem and Placa.
                    XElement[] eles_Remolques = ele_AutotranspFeds[0].Elements(cartaporte + "Remolques").Elements(cartaporte + "Remolque").ToArray();

                    if (eles_Remolques.Length > 0)
                    {
                        // Elements on a sequence flattens every Remolques container, so trailers
                        // from several containers are joined in document order into this one list.
                        List<CartaPorteMercanciasAutotransporteFederalRemolque> csRemolques = new List<CartaPorteMercanciasAutotransporteFederalRemolque>();
                        foreach (XElement item in eles_Remolques)
                        {
                            CartaPorteMercanciasAutotransporteFederalRemolque csRemolque = new CartaPorteMercanciasAutotransporteFederalRemolque();
                            csRemolque.SubTipoRem = GetAttributeValueStr(item, "SubTipoRem");
                            csRemolque.Placa = GetAttributeValueStr(item, "Placa");
                            csRemolques.Add(csRemolque);
                        }
                        // Assigned only when at least one trailer was found, so no trailers leaves
                        // Remolques null rather than empty.
                        csAutotransp.Remolques = csRemolques.ToArray();
                    }

                    // Attached last, after vehicle and trailer data are complete.
                    csMercancias.AutotransporteFederal = csAutotransp;
                }

                // The air block follows the single-occurrence rule, and all of its fields are
                // strings.
                XElement[] ele_TransporteAereos = Array.FindAll(eles_Child, x => x.Name == cartaporte + "TransporteAereo");

                // A document with two TransporteAereo children gets no air data at all.
                if (ele_TransporteAereos.Length == 1)
                {
                    CartaPorteMercanciasTransporteAereo csAereo = new CartaPorteMercanciasTransporteAereo();
                    csAereo.PermSCT = GetAttributeValueStr(ele_TransporteAereos[0], "PermSCT");
                    csAereo.NumPermisoSCT = GetAttributeValueStr(ele_TransporteAereos[0], "NumPermisoSCT");
                    csAereo.MatriculaAeronave = GetAttributeValueStr(ele_TransporteAereos[0], "MatriculaAeronave");
                    csAereo.NombreAseg = GetAttributeValueStr(ele_TransporteAereos[0], "NombreAseg");
                    csAereo.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteAereos[0], "NumPolizaSeguro");
                    csAereo.NumeroGuia = GetAttributeValueStr(ele_TransporteAereos[0], "NumeroGuia");
                    csAereo.LugarContrato = GetAttributeValueStr(ele_TransporteAereos[0], "LugarContrato");
                    csAereo.RFCTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "RFCTransportista");
                    csAereo.CodigoTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "CodigoTransportista");
                    csAereo.NumRegIdTribTranspor = GetAttributeValueStr(ele_TransporteAereos[0], "NumRegIdTribTranspor");
                    csAereo.ResidenciaFiscalTranspor = GetAttributeValueStr(ele_TransporteAereos[0], "ResidenciaFiscalTranspor");
                    csAereo.NombreTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "NombreTransportista");
                    csAereo.RFCEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "RFCEmbarcador");
                    csAereo.NumRegIdTribEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "NumRegIdTribEmbarc");
                    csAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "ResidenciaFiscalEmbarc");
                    csAereo.NombreEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "NombreEmbarcador");
                    csMercancias.TransporteAereo = csAereo;
                }

                // Rail block: attributes first, then Carro and DerechosDePaso children, each found
                // by filtering one snapshot of the block's children.
                XElement[] ele_TransporteFerr = Array.FindAll(eles_Child, x => x.Name == cartaporte + "TransporteFerroviario");

                if (ele_TransporteFerr.Length == 1)
                {
                    CartaPorteMercanciasTransporteFerroviario csFerrov = new CartaPorteMercanciasTransporteFerroviario();
                    csFerrov.TipoDeServicio = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeServicio");
                    csFerrov.NombreAseg = GetAttributeValueStr(ele_TransporteFerr[0], "NombreAseg");
                    csFerrov.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteFerr[0], "NumPolizaSeguro");
                    csFerrov.Concesionario = GetAttributeValueStr(ele_TransporteFerr[0], "Concesionario");

                    // Captured once and filtered twice, for cars and for trackage rights.
                    XElement[] eles_FerrovAux = ele_TransporteFerr[0].Elements().ToArray();

                    // Each Carro becomes one entry with its own optional Contenedor list.
                    XElement[] eles_CarrosFerrov = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte + "Carro");

                    if (eles_CarrosFerrov.Length > 0)
                    {
                        List<CartaPorteMercanciasTransporteFerroviarioCarro> csCarrosFerrov = new List<CartaPorteMercanciasTransporteFerroviarioCarro>();

                        foreach (XElement itemCarros in eles_CarrosFerrov)
                        {
                            CartaPorteMercanciasTransporteFerroviarioCarro csCarroFerr = new CartaPorteMercanciasTransporteFerroviarioCarro();
                            csCarroFerr.TipoCarro = GetAttributeValueStr(itemCarros, "TipoCarro");
                            csCarroFerr.MatriculaCarro = GetAttributeValueStr(itemCarros, "MatriculaCarro");
                            csCarroFerr.GuiaCarro = GetAttributeValueStr(itemCarros, "GuiaCarro");
                            // Tonnage is decimal; unparsable text reads as 0, with no flag to mark
                            // it.
                            csCarroFerr.ToneladasNetasCarro = GetAttributeValueDecimal(itemCarros, "ToneladasNetasCarro");

                            XElement[] eles_CarroAux = itemCarros.Elements().ToArray();

                            XElement[] eles_Contenedores = Array.FindAll(eles_CarroAux, x => x.Name == cartaporte + "Contenedor");

                            // Contenedor stays null for a car with no containers.
                            if (eles_Contenedores.Length > 0)
                            {
                                List<CartaPorteMercanciasTransporteFerroviarioCarroContenedor> csContenedors = new List<CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();
                                foreach (XElement itemContenedor in eles_Contenedores)
                                {
                                    CartaPorteMercanciasTransporteFerroviarioCarroContenedor csContenedor = new CartaPorteMercanciasTransporteFerroviarioCarroContenedor();
                                    csContenedor.TipoContenedor = GetAttributeValueStr(itemContenedor, "TipoContenedor");
                                    csContenedor.PesoContenedorVacio = GetAttributeValueDecimal(itemContenedor, "PesoContenedorVacio");
                                    csContenedor.PesoNetoMercancia = GetAttributeValueDecimal(itemContenedor, "PesoNetoMercancia");
                                    csContenedors.Add(csContenedor);
                                }

                                csCarroFerr.Contenedor = csContenedors.ToArray();
                            }

                            csCarrosFerrov.Add(csCarroFerr);
                        }

                        // Assigned only when at least one Carro exists, so a rail block without
                        // cars leaves Carro null.
                        csFerrov.Carro = csCarrosFerrov.ToArray();

                    }

                    // DerechosDePaso entries come from the same snapshot, so their position
                    // relative to the Carro elements does not matter.
                    XElement[] eles_DerechosDePaso = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte + "DerechosDePaso");

                    if (eles_DerechosDePaso.Length > 0)
                    {
                        List<CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> csDerechosDePaso = new List<CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        foreach (XElement item in eles_DerechosDePaso)
                        {
                            CartaPorteMercanciasTransporteFerroviarioDerechosDePaso csDerechoDePaso = new CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();

                            csDerechoDePaso.TipoDerechoDePaso = GetAttributeValueStr(item, "TipoDerechoDePaso");
                            // KilometrajePagado "35.5" becomes 35.5; an absent attribute becomes
                            // 0.
                            csDerechoDePaso.KilometrajePagado = GetAttributeValueDecimal(item, "KilometrajePagado");

                            csDerechosDePaso.Add(csDerechoDePaso);
                        }

                        csFerrov.DerechosDePaso = csDerechosDePaso.ToArray();
                    }

                    csMercancias.TransporteFerroviario = csFerrov;
                }

                // The maritime block is again read only for a single occurrence.
                XElement[] ele_TransporteMaritimos = Array.FindAll(eles_Child, x => x.Name == cartaporte + "TransporteMaritimo");

                if (ele_TransporteMaritimos.Length == 1)
                {
                    CartaPorteMercanciasTransporteMaritimo csMaritim = new CartaPorteMercanciasTransporteMaritimo();
                    csMaritim.PermSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermSCT");
                    csMaritim.NumPermisoSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPermisoSCT");
                    csMaritim.NombreAseg = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAseg");
                    csMaritim.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPolizaSeguro");
                    csMaritim.TipoEmbarcacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoEmbarcacion");
                    csMaritim.Matricula = GetAttributeValueStr(ele_TransporteMaritimos[0], "Matricula");
                    csMaritim.NumeroOMI = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumeroOMI");
                    // The year is read as an integer: "1998" gives 1998, and a missing value gives
                    // 0.
                    csMaritim.AnioEmbarcacion = GetAttributeValueInt(ele_TransporteMaritimos[0], "AnioEmbarcacion");
                    csMaritim.NombreEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreEmbarc");
                    csMaritim.NacionalidadEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NacionalidadEmbarc");
                    // Gross tonnage goes through the decimal helper, with its zero default.
                    csMaritim.UnidadesDeArqBruto = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "UnidadesDeArqBruto");
                    csMaritim.TipoCarga = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoCarga");
                    csMaritim.NumCertITC = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumCertITC");
                    csMaritim.Eslora = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Eslora");
                    csMaritim.Manga = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Manga");
                    csMaritim.Calado = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Calado");
                    csMaritim.LineaNaviera = GetAttributeValueStr(ele_TransporteMaritimos[0], "LineaNaviera");
                    csMaritim.NombreAgenteNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAgenteNaviero");
                    csMaritim.NumAutorizacionNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumAutorizacionNaviero");
                    csMaritim.NumViaje = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumViaje");
                    csMaritim.NumConocEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumConocEmbarc");
                    csMaritim.AnioEmbarcacionSpecified = (string.IsNullOrWhiteSpace(csMaritim.AnioEmbarcacion.ToString()) ? false : true);
                    // Calado, Eslora and Manga flags each follow the greater-than-zero rule;
                    // Eslora="0" or absent leaves EsloraSpecified false.
                    csMaritim.CaladoSpecified = (csMaritim.Calado > decimal.Zero) ? true : false;
                    csMaritim.EsloraSpecified = (csMaritim.Eslora > decimal.Zero) ? true : false;
                    csMaritim.MangaSpecified = (csMaritim.Manga > decimal.Zero) ? true : false;

                    // Snapshot of the maritime block's children, used only for the container
                    // filter.
                    XElement[] eles_MaritimAu = ele_TransporteMaritimos[0].Elements().ToArray();

                    // Containers here are direct Contenedor children of the maritime block; rail
                    // containers are found under each Carro instead.
                    XElement[] eles_ContenedMaritim = Array.FindAll(eles_MaritimAu, x => x.Name == cartaporte + "Contenedor");

                    if (eles_ContenedMaritim.Length > 0)
                    {
                        List<CartaPorteMercanciasTransporteMaritimoContenedor> csContenedMarits = new List<CartaPorteMercanciasTransporteMaritimoContenedor>();

                        foreach (XElement item in eles_ContenedMaritim)
                        {
                            CartaPorteMercanciasTransporteMaritimoContenedor csContenedorMaritim = new CartaPorteMercanciasTransporteMaritimoContenedor();
                            csContenedorMaritim.MatriculaContenedor = GetAttributeValueStr(item, "MatriculaContenedor");
                            csContenedorMaritim.TipoContenedor = GetAttributeValueStr(item, "TipoContenedor");
                            csContenedorMaritim.NumPrecinto = GetAttributeValueStr(item, "NumPrecinto");
                            csContenedMarits.Add(csContenedorMaritim);
                        }
                        csMaritim.Contenedor = csContenedMarits.ToArray();
                    }

                    csMercancias.TransporteMaritimo = csMaritim;
                }

                // Returned even when Mercancias has no recognised children; then only the totals
                // and an empty Mercancia array are set.
                return csMercancias;
            }
            catch (Exception ex)
            {
                // The prefix names this helper, and the caller's catch adds its own prefix in
                // front.
                throw new Exception("GetCartaPorteMercancias: " + ex.Message);
            }
        }

        /// <summary>
        /// Maps the 1.0 FiguraTransporte block into one object: CveTransporte, then the Operadores,
        /// Propietario, Arrendatario and Notificado lists, each entry with an optional Domicilio.
        /// Sections that are absent or empty leave their property null.
        /// </summary>
        private CartaPorteFiguraTransporte GetFiguraTransporte(XElement doc_FiguraTransporte)
        {
            try
            {
                CartaPorteFiguraTransporte csFigura = new CartaPorteFiguraTransporte();

                // The transport key is kept as text, empty when absent.
                csFigura.CveTransporte = GetAttributeValueStr(doc_FiguraTransporte, "CveTransporte");

                // Snapshot of direct children, used below for Arrendatario and Notificado;
                // Operadores and Propietario are reached through Element instead.
                XElement[] eles_AuxFigura = doc_FiguraTransporte.Elements().ToArray();

                // Only the first Operadores container is read.
                XElement ele_Operadores = doc_FiguraTransporte.Element(cartaporte + "Operadores");

                if (ele_Operadores != null)
                {
                    // Only children named Operador in the 1.0 namespace count as operators.
                    XElement[] eles_Operadores = Array.FindAll(ele_Operadores.Elements().ToArray(), x => x.Name == cartaporte + "Operador");

                    if (eles_Operadores.Length > 0)
                    {
                        List<CartaPorteFiguraTransporteOperadoresOperador> cs_Operadores = new List<CartaPorteFiguraTransporteOperadoresOperador>();

                        foreach (XElement item in eles_Operadores)
                        {
                            CartaPorteFiguraTransporteOperadoresOperador csOperador = new CartaPorteFiguraTransporteOperadoresOperador();
                            csOperador.RFCOperador = GetAttributeValueStr(item, "RFCOperador");
                            csOperador.NumLicencia = GetAttributeValueStr(item, "NumLicencia");
                            csOperador.NombreOperador = GetAttributeValueStr(item, "NombreOperador");
                            csOperador.NumRegIdTribOperador = GetAttributeValueStr(item, "NumRegIdTribOperador");
                            csOperador.ResidenciaFiscalOperador = GetAttributeValueStr(item, "ResidenciaFiscalOperador");

                            // An operator's address is optional; when present, only the first
                            // Domicilio is read.
                            XElement ele_DomicilioOperador = item.Element(cartaporte + "Domicilio");

                            if (ele_DomicilioOperador != null)
                            {
                                CartaPorteFiguraTransporteOperadoresOperadorDomicilio csDomicOperador = new CartaPorteFiguraTransporteOperadoresOperadorDomicilio();
                                csDomicOperador.Calle = GetAttributeValueStr(ele_DomicilioOperador, "Calle");
                                csDomicOperador.NumeroExterior = GetAttributeValueStr(ele_DomicilioOperador, "NumeroExterior");
                                csDomicOperador.NumeroInterior = GetAttributeValueStr(ele_DomicilioOperador, "NumeroInterior");
                                csDomicOperador.Colonia = GetAttributeValueStr(ele_DomicilioOperador, "Colonia");
                                csDomicOperador.Localidad = GetAttributeValueStr(ele_DomicilioOperador, "Localidad");
                                csDomicOperador.Referencia = GetAttributeValueStr(ele_DomicilioOperador, "Referencia");
                                csDomicOperador.Municipio = GetAttributeValueStr(ele_DomicilioOperador, "Municipio");
                                csDomicOperador.Estado = GetAttributeValueStr(ele_DomicilioOperador, "Estado");
                                csDomicOperador.Pais = GetAttributeValueStr(ele_DomicilioOperador, "Pais");
                                csDomicOperador.CodigoPostal = GetAttributeValueStr(ele_DomicilioOperador, "CodigoPostal");

                                csOperador.Domicilio = csDomicOperador;
                            }

                            cs_Operadores.Add(csOperador);
                        }

                        // The operators are wrapped in a jagged array with exactly one row, so
                        // Operadores[0] holds every operator read from the first Operadores
                        // element.
                        csFigura.Operadores = new CartaPorteFiguraTransporteOperadoresOperador[][] { cs_Operadores.ToArray() };
                    }
                }

                // Looked up with Element, so at most the first Propietario element contributes.
                XElement ele_Propietario = doc_FiguraTransporte.Element(cartaporte + "Propietario");

                if (ele_Propietario != null)
                {
                    XElement[] eles_Propietario = ele_Propietario.Elements().ToArray();

                    if (eles_Propietario.Length > 0)
                    {
                        List<CartaPorteFiguraTransportePropietario> cs_Operadores = new List<CartaPorteFiguraTransportePropietario>();

                        foreach (XElement item in eles_Propietario)
                        {
                            CartaPorteFiguraTransportePropietario csPropietario = new CartaPorteFiguraTransportePropietario();
                            csPropietario.RFCPropietario = GetAttributeValueStr(item, "RFCPropietario");
                            csPropietario.NombrePropietario = GetAttributeValueStr(item, "NombrePropietario");
                            csPropietario.NumRegIdTribPropietario = GetAttributeValueStr(item, "NumRegIdTribPropietario");
                            csPropietario.ResidenciaFiscalPropietario = GetAttributeValueStr(item, "ResidenciaFiscalPropietario");

                            XElement ele_Domicilio = item.Element(cartaporte + "Domicilio");

                            if (ele_Domicilio != null)
                            {
                                CartaPorteFiguraTransportePropietarioDomicilio csDomicPropietario = new CartaPorteFiguraTransportePropietarioDomicilio();
                                csDomicPropietario.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                                csDomicPropietario.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                                csDomicPropietario.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                                csDomicPropietario.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                                csDomicPropietario.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                                csDomicPropietario.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                                csDomicPropietario.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                                csDomicPropietario.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                                csDomicPropietario.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                                csDomicPropietario.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                                csPropietario.Domicilio = csDomicPropietario;
                            }

                            cs_Operadores.Add(csPropietario);
                        }

                        csFigura.Propietario = cs_Operadores.ToArray();
                    }
                }

                // Arrendatario entries are direct children of FiguraTransporte, so every
                // occurrence is kept, in document order.
                XElement[] eles_Arrendatario = Array.FindAll(eles_AuxFigura, x => x.Name == cartaporte + "Arrendatario");
                if (eles_Arrendatario.Length > 0)
                {
                    List<CartaPorteFiguraTransporteArrendatario> cs_Arrendatarios = new List<CartaPorteFiguraTransporteArrendatario>();

                    foreach (XElement item in eles_Arrendatario)
                    {
                        CartaPorteFiguraTransporteArrendatario csArrenda = new CartaPorteFiguraTransporteArrendatario();
                        csArrenda.RFCArrendatario = GetAttributeValueStr(item, "RFCArrendatario");
                        csArrenda.NombreArrendatario = GetAttributeValueStr(item, "NombreArrendatario");
                        csArrenda.NumRegIdTribArrendatario = GetAttributeValueStr(item, "NumRegIdTribArrendatario");
                        csArrenda.ResidenciaFiscalArrendatario = GetAttributeValueStr(item, "ResidenciaFiscalArrendatario");
                        // The address lookup is per lessee; a lessee without Domicilio keeps a
                        // null address.
                        XElement ele_Domicilio = item.Element(cartaporte + "Domicilio");

                        if (ele_Domicilio != null)
                        {
                            CartaPorteFiguraTransporteArrendatarioDomicilio csDomiArrendat = new CartaPorteFiguraTransporteArrendatarioDomicilio();
                            csDomiArrendat.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                            csDomiArrendat.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                            csDomiArrendat.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                            csDomiArrendat.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                            csDomiArrendat.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                            csDomiArrendat.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                            csDomiArrendat.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                            csDomiArrendat.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                            csDomiArrendat.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                            csDomiArrendat.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                            csArrenda.Domicilio = csDomiArrendat;
                        }
                        cs_Arrendatarios.Add(csArrenda);
                    }

                    csFigura.Arrendatario = cs_Arrendatarios.ToArray();
                }

                // Notificado follows the same pattern as Arrendatario, each entry with an optional
                // first Domicilio.
                XElement[] eles_Notificados = Array.FindAll(eles_AuxFigura, x => x.Name == cartaporte + "Notificado");
                if (eles_Notificados.Length > 0)
                {
                    List<CartaPorteFiguraTransporteNotificado> cs_Notificados = new List<CartaPorteFiguraTransporteNotificado>();

                    foreach (XElement item in eles_Notificados)
                    {
                        CartaPorteFiguraTransporteNotificado csNotificado = new CartaPorteFiguraTransporteNotificado();
                        csNotificado.RFCNotificado = GetAttributeValueStr(item, "RFCNotificado");
                        csNotificado.NombreNotificado = GetAttributeValueStr(item, "NombreNotificado");
                        csNotificado.NumRegIdTribNotificado = GetAttributeValueStr(item, "NumRegIdTribNotificado");
                        csNotificado.ResidenciaFiscalNotificado = GetAttributeValueStr(item, "ResidenciaFiscalNotificado");
                        // Only the first Domicilio of each notified party is mapped.
                        XElement ele_Domicilio = item.Element(cartaporte + "Domicilio");

                        if (ele_Domicilio != null)
                        {
                            CartaPorteFiguraTransporteNotificadoDomicilio csDomiNotific = new CartaPorteFiguraTransporteNotificadoDomicilio();
                            csDomiNotific.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                            csDomiNotific.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                            csDomiNotific.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                            csDomiNotific.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                            csDomiNotific.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                            csDomiNotific.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                            csDomiNotific.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                            csDomiNotific.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                            csDomiNotific.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                            csDomiNotific.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                            csNotificado.Domicilio = csDomiNotific;
                        }
                        cs_Notificados.Add(csNotificado);
                    }

                    csFigura.Notificado = cs_Notificados.ToArray();
                }

                // Sections that were missing stay null on the returned object.
                return csFigura;

            }
            catch (Exception ex)
            {
                // The message names the helper but not the version, which matches the 2.0 helper's
                // prefix.
                throw new Exception("GetFiguraTransporte: " + ex.Message);
            }
        }
        #endregion


        #region Functions Cartas Porte 2.0

        /// <summary>
        /// Reads the 2.0 complement in the same overall shape as the 1.0 reader. In 2.0 the
        /// locations are flat Ubicacion entries, the parties are a TiposFigura list, and
        /// PaisOrigenDestino is read. Returns null when there is no 2.0 CartaPorte under
        /// Complemento.
        /// </summary>
        public CFDLib.Entities.Complementos.CartaPorte20.CartaPorte GetCartaPorte20(string xml)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte20.CartaPorte csCartaPorte = null;

                XElement doc_FiscXml;

                try
                {
                    doc_FiscXml = XElement.Parse(xml);
                }
                catch (Exception)
                {
                    // Unlike the 1.0 reader, the parse error detail is dropped; the caller sees
                    // only this fixed text, with the prefix from the catch below.
                    throw new Exception("No fue posible obtener el elemento. Verificar el .XML");
                }

                // cfdi 3 first and cfdi 4 as fallback, the same order GetVersion uses, so a
                // document that GetVersion reports as 2.0 is found here too.
                XElement ele_Complemento = doc_FiscXml.Element(cfdi + "Complemento");

                if (ele_Complemento == null)
                {
                    ele_Complemento = doc_FiscXml.Element(cfdi4 + "Complemento");
                }

                if (ele_Complemento != null)
                {
                    // Looks only for the 2.0-qualified CartaPorte; a 1.0 or 3.x complement leaves
                    // the result null.
                    XElement ele_cartaPortee = ele_Complemento.Element(cartaporte20 + "CartaPorte");

                    if (ele_cartaPortee != null)
                    {
                        csCartaPorte = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorte();
                        // Copied as text; this reader does not compare it with "2.0".
                        csCartaPorte.Version = GetAttributeValueStr(ele_cartaPortee, "Version");

                        // Guarded mapping: "Sí" in any case gives Sí, any other non-blank value
                        // gives No, and a blank value leaves the default.
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "TranspInternac")))
                            csCartaPorte.TranspInternac = ((GetAttributeValueStr(ele_cartaPortee, "TranspInternac").ToUpper() == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí : CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.No);
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc")))
                        {
                            // "Entrada" in any case gives Entrada, and any other non-blank text
                            // gives Salida.
                            csCartaPorte.EntradaSalidaMerc = ((GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc").ToUpper() == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Entrada : CFDLib.Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Salida);
                            csCartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(csCartaPorte.EntradaSalidaMerc.ToString()) ? false : true;
                        }
                        // The origin or destination country is copied as text.
                        csCartaPorte.PaisOrigenDestino = GetAttributeValueStr(ele_cartaPortee, "PaisOrigenDestino");
                        csCartaPorte.ViaEntradaSalida = GetAttributeValueStr(ele_cartaPortee, "ViaEntradaSalida");
                        csCartaPorte.TotalDistRec = GetAttributeValueDecimal(ele_cartaPortee, "TotalDistRec");
                        // TotalDistRec of "0" or an absent attribute leaves the flag false.
                        csCartaPorte.TotalDistRecSpecified = (csCartaPorte.TotalDistRec > decimal.Zero) ? true : false;

                        XElement ele_Ubicaciones = ele_cartaPortee.Element(cartaporte20 + "Ubicaciones");
                        if (ele_Ubicaciones != null)
                        {
                            // List from the helper converted to the entity's array; no children
                            // gives an empty array.
                            csCartaPorte.Ubicaciones = GetCartaPorteUbicacion20(ele_Ubicaciones).ToArray();
                        }

                        XElement ele_Mercancias = ele_cartaPortee.Element(cartaporte20 + "Mercancias");
                        if (ele_Mercancias != null)
                        {
                            // One Mercancias object, built by the 2.0 helper.
                            csCartaPorte.Mercancias = GetCartaPorteMercancias20(ele_Mercancias);
                        }

                        XElement ele_FiguraTransporte = ele_cartaPortee.Element(cartaporte20 + "FiguraTransporte");
                        if (ele_FiguraTransporte != null)
                        {
                            // FiguraTransporte becomes an array of TiposFigura entries; an element
                            // with no TiposFigura children gives an empty array.
                            csCartaPorte.FiguraTransporte = GetFiguraTransporte20(ele_FiguraTransporte).ToArray();
                        }
                    }
                }

                // Null means the XML parsed but holds no 2.0 complement.
                return csCartaPorte;
            }
            catch (Exception ex)
            {
                // Uses the same "GetCartaPorte: " prefix as the 1.0 reader, so the message alone
                // does not say which version failed.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }

        /// <summary>
        /// In 2.0, each Ubicacion carries its role in TipoUbicacion instead of separate Origen and
        /// Destino children, so every attribute is read from the Ubicacion itself and only
        /// Domicilio is a child.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion> GetCartaPorteUbicacion20(XElement doc_Ubicaciones)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion> csUbicaciones = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion>();

                // Every child node is taken, in document order, and parsed again one at a time.
                foreach (XNode item in doc_Ubicaciones.Nodes())
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion csUbicacion = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion();
                    // Standalone copy of the child; its namespaced names survive the round trip,
                    // so the cartaporte20 lookups below still match.
                    XElement doc_Ubicacion = XElement.Parse(item.ToString());

                    // Read once into a local because it is both tested and compared.
                    string tipoUbicacion = GetAttributeValueStr(doc_Ubicacion, "TipoUbicacion");

                    if (!string.IsNullOrWhiteSpace(tipoUbicacion))
                    {
                        // "Destino" in any case maps to Destino; any other non-blank value,
                        // including a misspelling, maps to Origen. A blank value leaves the enum
                        // default.
                        csUbicacion.TipoUbicacion = (tipoUbicacion.ToUpper() == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino.ToString().ToUpper() ? CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino : CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Origen);
                    }

                    // The identifier is kept as text, with no uniqueness or format check.
                    csUbicacion.IDUbicacion = GetAttributeValueStr(doc_Ubicacion, "IDUbicacion");
                    csUbicacion.RFCRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "RFCRemitenteDestinatario");
                    csUbicacion.NombreRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "NombreRemitenteDestinatario");
                    csUbicacion.NumRegIdTrib = GetAttributeValueStr(doc_Ubicacion, "NumRegIdTrib");
                    csUbicacion.ResidenciaFiscal = GetAttributeValueStr(doc_Ubicacion, "ResidenciaFiscal");
                    csUbicacion.NumEstacion = GetAttributeValueStr(doc_Ubicacion, "NumEstacion");
                    csUbicacion.NombreEstacion = GetAttributeValueStr(doc_Ubicacion, "NombreEstacion");

                    // Presence of the attribute, not its content, decides the Specified flag
                    // below.
                    XAttribute att_NavegacionTrafico = doc_Ubicacion.Attribute("NavegacionTrafico");

                    // A present attribute gives Altura only for "Altura" in any case; any other
                    // text, including empty, gives Autotransporte.
                    if (att_NavegacionTrafico != null)
                    {
                        csUbicacion.NavegacionTrafico = ((att_NavegacionTrafico.Value.ToString().ToUpper() == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionNavegacionTrafico.Altura.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionNavegacionTrafico.Altura : CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionNavegacionTrafico.Autotransporte);
                        csUbicacion.NavegacionTraficoSpecified = true;
                    }
                    else
                    {
                        csUbicacion.NavegacionTraficoSpecified = false;
                    }

                    // In 2.0 one date-time attribute serves both departure and arrival, copied as
                    // text.
                    csUbicacion.FechaHoraSalidaLlegada = GetAttributeValueStr(doc_Ubicacion, "FechaHoraSalidaLlegada");
                    csUbicacion.TipoEstacion = GetAttributeValueStr(doc_Ubicacion, "TipoEstacion");
                    csUbicacion.DistanciaRecorrida = GetAttributeValueDecimal(doc_Ubicacion, "DistanciaRecorrida");
                    // The distance flag is true only for a positive value.
                    csUbicacion.DistanciaRecorridaSpecified = (csUbicacion.DistanciaRecorrida > decimal.Zero) ? true : false;

                    // Only the first Domicilio is read.
                    XElement ele_Domicilio = doc_Ubicacion.Element(cartaporte20 + "Domicilio");

                    if (ele_Domicilio != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionDomicilio csUbicaDomicilio = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionDomicilio();
                        csUbicaDomicilio.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                        csUbicaDomicilio.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                        csUbicaDomicilio.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                        csUbicaDomicilio.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                        csUbicaDomicilio.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                        csUbicaDomicilio.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                        csUbicaDomicilio.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                        csUbicaDomicilio.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                        csUbicaDomicilio.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                        csUbicaDomicilio.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                        csUbicacion.Domicilio = csUbicaDomicilio;
                    }

                    // Added whether or not a Domicilio was present.
                    csUbicaciones.Add(csUbicacion);
                }
                return csUbicaciones;
            }
            catch (Exception ex)
            {
                // The prefix names the 2.0 helper.
                throw new Exception("GetCartaPorteUbicacion20: " + ex.Message);
            }
        }

        /// <summary>
        /// 2.0 goods mapping: like 1.0, but each Mercancia may also carry Pedimentos and
        /// GuiasIdentificacion, the road block is named Autotransporte and has a Seguros child, and
        /// only PesoNetoTotal gets a Specified flag.
        /// </summary>
        private CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercancias GetCartaPorteMercancias20(XElement doc_Mercancias)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercancias csMercancias = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercancias();
                List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia> csMercs = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia>();
                // Gross total weight is read as a decimal; no Specified flag is set for it in this
                // version.
                csMercancias.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                csMercancias.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                csMercancias.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                // The declared count is stored as read and not checked against the Mercancia
                // children.
                csMercancias.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                csMercancias.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");
                // PesoNetoTotal="0" or absent leaves the flag false.
                csMercancias.PesoNetoTotalSpecified = (csMercancias.PesoNetoTotal > decimal.Zero) ? true : false;

                // Single snapshot reused by each name filter below.
                XElement[] eles_Child = doc_Mercancias.Elements().ToArray();

                // Iterates only 2.0-qualified Mercancia children, in document order.
                foreach (XElement item in Array.FindAll(eles_Child, x => x.Name == cartaporte20 + "Mercancia"))
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia csMerc = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia();

                    csMerc.BienesTransp = GetAttributeValueStr(item, "BienesTransp");
                    csMerc.ClaveSTCC = GetAttributeValueStr(item, "ClaveSTCC");
                    csMerc.Descripcion = GetAttributeValueStr(item, "Descripcion");
                    // Cantidad has no Specified flag in this version; 0 stands for absent or
                    // unparsable.
                    csMerc.Cantidad = GetAttributeValueDecimal(item, "Cantidad");
                    csMerc.ClaveUnidad = GetAttributeValueStr(item, "ClaveUnidad");
                    csMerc.Unidad = GetAttributeValueStr(item, "Unidad");
                    csMerc.Dimensiones = GetAttributeValueStr(item, "Dimensiones");

                    // Blank MaterialPeligroso leaves both the value and the flag untouched.
                    if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(item, "MaterialPeligroso")))
                    {
                        // "SÍ" after upper-casing gives Sí; any other non-blank value gives No.
                        csMerc.MaterialPeligroso = ((GetAttributeValueStr(item, "MaterialPeligroso").ToUpper() == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí : CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.No);
                        csMerc.MaterialPeligrosoSpecified = (string.IsNullOrWhiteSpace(csMerc.MaterialPeligroso.ToString()) ? false : true);
                    }
                    csMerc.CveMaterialPeligroso = GetAttributeValueStr(item, "CveMaterialPeligroso");
                    csMerc.Embalaje = GetAttributeValueStr(item, "Embalaje");
                    csMerc.DescripEmbalaje = GetAttributeValueStr(item, "DescripEmbalaje");
                    // Decimal helpers give 0 for absent values, for example PesoEnKg missing gives
                    // 0.
                    csMerc.PesoEnKg = GetAttributeValueDecimal(item, "PesoEnKg");
                    csMerc.ValorMercancia = GetAttributeValueDecimal(item, "ValorMercancia");
                    csMerc.Moneda = GetAttributeValueStr(item, "Moneda");
                    csMerc.FraccionArancelaria = GetAttributeValueStr(item, "FraccionArancelaria");
                    csMerc.UUIDComercioExt = GetAttributeValueStr(item, "UUIDComercioExt");

                    // Child snapshot for this item, shared by the Pedimentos, GuiasIdentificacion
                    // and CantidadTransporta filters.
                    XElement[] eles_Mercancia = item.Elements().ToArray();

                    // Each Pedimentos child holds one Pedimento attribute; several children become
                    // several entries.
                    XElement[] eles_Pedimentos = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte20 + "Pedimentos");

                    if (eles_Pedimentos.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos> csPedimentos = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos>();

                        foreach (XElement item_Pedimento in eles_Pedimentos)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos csPedimento = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos();

                            // The customs entry number is kept as text with no format check.
                            csPedimento.Pedimento = GetAttributeValueStr(item_Pedimento, "Pedimento");

                            csPedimentos.Add(csPedimento);
                        }

                        // Assigned only when at least one Pedimentos child exists.
                        csMerc.Pedimentos = csPedimentos.ToArray();
                    }

                    // Identification guides are optional and repeatable.
                    XElement[] eles_GuiasIdentificacion = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte20 + "GuiasIdentificacion");

                    if (eles_GuiasIdentificacion.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion> csGuiasIdentificacion = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion>();

                        foreach (XElement item_GuiIden in eles_GuiasIdentificacion)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion csGuiaIdentif = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion();

                            csGuiaIdentif.NumeroGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "NumeroGuiaIdentificacion");
                            csGuiaIdentif.DescripGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "DescripGuiaIdentificacion");
                            // The guide weight is parsed as a decimal; "1.2" gives 1.2 under a
                            // culture that uses a dot as the decimal separator.
                            csGuiaIdentif.PesoGuiaIdentificacion = GetAttributeValueDecimal(item_GuiIden, "PesoGuiaIdentificacion");

                            csGuiasIdentificacion.Add(csGuiaIdentif);
                        }

                        // Left null when the item has no guides.
                        csMerc.GuiasIdentificacion = csGuiasIdentificacion.ToArray();
                    }



                    // CantidadTransporta entries are read the same way as in 1.0, from the 2.0
                    // namespace.
                    XElement[] eles_CantidadTransporta = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte20 + "CantidadTransporta");

                    if (eles_CantidadTransporta.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta> csCantTransps = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta>();

                        foreach (XElement item_CantTransp in eles_CantidadTransporta)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta csCantTransp = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta();

                            // Quantity through the decimal helper, 0 when absent.
                            csCantTransp.Cantidad = GetAttributeValueDecimal(item_CantTransp, "Cantidad");
                            csCantTransp.IDOrigen = GetAttributeValueStr(item_CantTransp, "IDOrigen");
                            csCantTransp.IDDestino = GetAttributeValueStr(item_CantTransp, "IDDestino");
                            csCantTransp.CvesTransporte = GetAttributeValueStr(item_CantTransp, "CvesTransporte");

                            csCantTransps.Add(csCantTransp);
                        }

                        csMerc.CantidadTransporta = csCantTransps.ToArray();
                    }

                    // Only the first DetalleMercancia is mapped.
                    XElement ele_DetalleMercancia = item.Element(cartaporte20 + "DetalleMercancia");

                    if (ele_DetalleMercancia != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaDetalleMercancia csDetalle = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaDetalleMercancia();

                        // 2.0 names the unit attribute UnidadPesoMerc, unlike UnidadPeso in 1.0.
                        csDetalle.UnidadPesoMerc = GetAttributeValueStr(ele_DetalleMercancia, "UnidadPesoMerc");
                        csDetalle.PesoBruto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoBruto");
                        csDetalle.PesoNeto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoNeto");
                        csDetalle.PesoTara = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoTara");
                        csDetalle.NumPiezas = GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas");
                        // Flag true only when the piece count parses to a positive integer.
                        csDetalle.NumPiezasSpecified = (GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas") > 0) ? true : false;
                        csMerc.DetalleMercancia = csDetalle;
                    }

                    csMercs.Add(csMerc);
                }
                // Empty array when there are no Mercancia children.
                csMercancias.Mercancia = csMercs.ToArray();

                // Road transport is read only when exactly one Autotransporte child exists.
                XElement[] ele_AutotranspFeds = Array.FindAll(eles_Child, x => x.Name == cartaporte20 + "Autotransporte");

                if (ele_AutotranspFeds.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporte csAutotransp = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporte();
                    csAutotransp.PermSCT = GetAttributeValueStr(ele_AutotranspFeds[0], "PermSCT");
                    csAutotransp.NumPermisoSCT = GetAttributeValueStr(ele_AutotranspFeds[0], "NumPermisoSCT");

                    // Vehicle data is optional; only the first IdentificacionVehicular is read.
                    XElement ele_IdVehicular = ele_AutotranspFeds[0].Element(cartaporte20 + "IdentificacionVehicular");

                    if (ele_IdVehicular != null)
                    {
                        // Created directly on the parent before its fields are filled, so it
                        // exists only when the element does.
                        csAutotransp.IdentificacionVehicular = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteIdentificacionVehicular();
                        csAutotransp.IdentificacionVehicular.ConfigVehicular = GetAttributeValueStr(ele_IdVehicular, "ConfigVehicular");
                        csAutotransp.IdentificacionVehicular.PlacaVM = GetAttributeValueStr(ele_IdVehicular, "PlacaVM");
                        csAutotransp.IdentificacionVehicular.AnioModeloVM = GetAttributeValueInt(ele_IdVehicular, "AnioModeloVM");
                    }

                    // Seguros is optional, and only the first one is read.
                    XElement ele_Seguros = ele_AutotranspFeds[0].Element(cartaporte20 + "Seguros");

                    if (ele_Seguros != null)
                    {
                        csAutotransp.Seguros = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteSeguros();
                        csAutotransp.Seguros.AseguraRespCivil = GetAttributeValueStr(ele_Seguros, "AseguraRespCivil");
                        csAutotransp.Seguros.PolizaRespCivil = GetAttributeValueStr(ele_Seguros, "PolizaRespCivil");
                        csAutotransp.Seguros.AseguraMedAmbiente = GetAttributeValueStr(ele_Seguros, "AseguraMedAmbiente");
                        csAutotransp.Seguros.PolizaMedAmbiente = GetAttributeValueStr(ele_Seguros, "PolizaMedAmbiente");
                        csAutotransp.Seguros.AseguraCarga = GetAttributeValueStr(ele_Seguros, "AseguraCarga");
                        csAutotransp.Seguros.PolizaCarga = GetAttributeValueStr(ele_Seguros, "PolizaCarga");
                        // PrimaSeguro is the only numeric field here and reads as 0 when missing.
                        csAutotransp.Seguros.PrimaSeguro = GetAttributeValueDecimal(ele_Seguros, "PrimaSeguro");
                    }

                    // Trailers from every Remolques container are gathered into one flat list.
                    XElement[] eles_Remolques = ele_AutotranspFeds[0].Elements(cartaporte20 + "Remolques").Elements(cartaporte20 + "Remolque").ToArray();

                    if (eles_Remolques.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque> csRemolques = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque>();
                        foreach (XElement item in eles_Remolques)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque csRemolque = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque();
                            csRemolque.SubTipoRem = GetAttributeValueStr(item, "SubTipoRem");
                            csRemolque.Placa = GetAttributeValueStr(item, "Placa");
                            csRemolques.Add(csRemolque);
                        }
                        csAutotransp.Remolques = csRemolques.ToArray();
                    }

                    // Assigned whether or not vehicle, insurance or trailer data was found.
                    csMercancias.Autotransporte = csAutotransp;
                }

                // The 2.0 air block reads twelve attributes, all as strings, from the single
                // TransporteAereo child.
                XElement[] ele_TransporteAereos = Array.FindAll(eles_Child, x => x.Name == cartaporte20 + "TransporteAereo");

                if (ele_TransporteAereos.Length == 1)
                {
                    // The air object is created only inside this branch, so it is null unless
                    // exactly one TransporteAereo exists.
                    csMercancias.TransporteAereo = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteAereo();
                    csMercancias.TransporteAereo.PermSCT = GetAttributeValueStr(ele_TransporteAereos[0], "PermSCT");
                    csMercancias.TransporteAereo.NumPermisoSCT = GetAttributeValueStr(ele_TransporteAereos[0], "NumPermisoSCT");
                    csMercancias.TransporteAereo.MatriculaAeronave = GetAttributeValueStr(ele_TransporteAereos[0], "MatriculaAeronave");
                    csMercancias.TransporteAereo.NombreAseg = GetAttributeValueStr(ele_TransporteAereos[0], "NombreAseg");
                    csMercancias.TransporteAereo.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteAereos[0], "NumPolizaSeguro");
                    csMercancias.TransporteAereo.NumeroGuia = GetAttributeValueStr(ele_TransporteAereos[0], "NumeroGuia");
                    csMercancias.TransporteAereo.LugarContrato = GetAttributeValueStr(ele_TransporteAereos[0], "LugarContrato");
                    csMercancias.TransporteAereo.CodigoTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "CodigoTransportista");
                    csMercancias.TransporteAereo.RFCEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "RFCEmbarcador");
                    csMercancias.TransporteAereo.NumRegIdTribEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "NumRegIdTribEmbarc");
                    csMercancias.TransporteAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "ResidenciaFiscalEmbarc");
                    csMercancias.TransporteAereo.NombreEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "NombreEmbarcador");
                }

                // The rail block also follows the exactly-one rule.
                XElement[] ele_TransporteFerr = Array.FindAll(eles_Child, x => x.Name == cartaporte20 + "TransporteFerroviario");

                if (ele_TransporteFerr.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviario csFerrov = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviario();
                    csFerrov.TipoDeServicio = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeServicio");
                    // Reads TipoDeTrafico in addition to the service type and the insurance data.
                    csFerrov.TipoDeTrafico = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeTrafico");
                    csFerrov.NombreAseg = GetAttributeValueStr(ele_TransporteFerr[0], "NombreAseg");
                    csFerrov.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteFerr[0], "NumPolizaSeguro");

                    XElement[] eles_FerrovAux = ele_TransporteFerr[0].Elements().ToArray();

                    // Cars are direct Carro children of the rail block.
                    XElement[] eles_CarrosFerrov = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte20 + "Carro");

                    if (eles_CarrosFerrov.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro> csCarrosFerrov = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro>();

                        foreach (XElement itemCarros in eles_CarrosFerrov)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro csCarroFerr = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro();
                            csCarroFerr.TipoCarro = GetAttributeValueStr(itemCarros, "TipoCarro");
                            csCarroFerr.MatriculaCarro = GetAttributeValueStr(itemCarros, "MatriculaCarro");
                            csCarroFerr.GuiaCarro = GetAttributeValueStr(itemCarros, "GuiaCarro");
                            // Net tons as decimal; absent gives 0.
                            csCarroFerr.ToneladasNetasCarro = GetAttributeValueDecimal(itemCarros, "ToneladasNetasCarro");

                            XElement[] eles_CarroAux = itemCarros.Elements().ToArray();

                            // Containers are looked up per car, under that car's own element.
                            XElement[] eles_Contenedores = Array.FindAll(eles_CarroAux, x => x.Name == cartaporte20 + "Contenedor");

                            if (eles_Contenedores.Length > 0)
                            {
                                List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor> csContenedors = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();
                                foreach (XElement itemContenedor in eles_Contenedores)
                                {
                                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor csContenedor = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor();
                                    csContenedor.TipoContenedor = GetAttributeValueStr(itemContenedor, "TipoContenedor");
                                    csContenedor.PesoContenedorVacio = GetAttributeValueDecimal(itemContenedor, "PesoContenedorVacio");
                                    csContenedor.PesoNetoMercancia = GetAttributeValueDecimal(itemContenedor, "PesoNetoMercancia");
                                    csContenedors.Add(csContenedor);
                                }

                                csCarroFerr.Contenedor = csContenedors.ToArray();
                            }

                            csCarrosFerrov.Add(csCarroFerr);
                        }

                        // Left null when the rail block has no cars.
                        csFerrov.Carro = csCarrosFerrov.ToArray();

                    }

                    // Trackage rights come from the same child snapshot as the cars.
                    XElement[] eles_DerechosDePaso = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte20 + "DerechosDePaso");

                    if (eles_DerechosDePaso.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> csDerechosDePaso = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        foreach (XElement item in eles_DerechosDePaso)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso csDerechoDePaso = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();

                            csDerechoDePaso.TipoDerechoDePaso = GetAttributeValueStr(item, "TipoDerechoDePaso");
                            // KilometrajePagado "120" gives 120; text that is not a number gives
                            // 0.
                            csDerechoDePaso.KilometrajePagado = GetAttributeValueDecimal(item, "KilometrajePagado");

                            csDerechosDePaso.Add(csDerechoDePaso);
                        }

                        csFerrov.DerechosDePaso = csDerechosDePaso.ToArray();
                    }

                    csMercancias.TransporteFerroviario = csFerrov;
                }

                // The maritime block follows the exactly-one rule.
                XElement[] ele_TransporteMaritimos = Array.FindAll(eles_Child, x => x.Name == cartaporte20 + "TransporteMaritimo");

                if (ele_TransporteMaritimos.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimo csMaritim = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimo();
                    csMaritim.PermSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermSCT");
                    csMaritim.NumPermisoSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPermisoSCT");
                    csMaritim.NombreAseg = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAseg");
                    csMaritim.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPolizaSeguro");
                    csMaritim.TipoEmbarcacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoEmbarcacion");
                    csMaritim.Matricula = GetAttributeValueStr(ele_TransporteMaritimos[0], "Matricula");
                    csMaritim.NumeroOMI = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumeroOMI");
                    // The year goes through the integer helper, 0 when absent or not an integer.
                    csMaritim.AnioEmbarcacion = GetAttributeValueInt(ele_TransporteMaritimos[0], "AnioEmbarcacion");
                    csMaritim.NombreEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreEmbarc");
                    csMaritim.NacionalidadEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NacionalidadEmbarc");
                    // Gross tonnage as decimal, 0 when absent.
                    csMaritim.UnidadesDeArqBruto = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "UnidadesDeArqBruto");
                    csMaritim.TipoCarga = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoCarga");
                    csMaritim.NumCertITC = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumCertITC");
                    csMaritim.Eslora = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Eslora");
                    csMaritim.Manga = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Manga");
                    csMaritim.Calado = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Calado");
                    csMaritim.LineaNaviera = GetAttributeValueStr(ele_TransporteMaritimos[0], "LineaNaviera");
                    csMaritim.NombreAgenteNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAgenteNaviero");
                    csMaritim.NumAutorizacionNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumAutorizacionNaviero");
                    csMaritim.NumViaje = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumViaje");
                    csMaritim.NumConocEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumConocEmbarc");
                    csMaritim.AnioEmbarcacionSpecified = (string.IsNullOrWhiteSpace(csMaritim.AnioEmbarcacion.ToString()) ? false : true);
                    // Each of the three dimension flags is true only for a positive value.
                    csMaritim.CaladoSpecified = (csMaritim.Calado > decimal.Zero) ? true : false;
                    csMaritim.EsloraSpecified = (csMaritim.Eslora > decimal.Zero) ? true : false;
                    csMaritim.MangaSpecified = (csMaritim.Manga > decimal.Zero) ? true : false;

                    XElement[] eles_MaritimAu = ele_TransporteMaritimos[0].Elements().ToArray();

                    // Maritime containers are direct children of the maritime block.
                    XElement[] eles_ContenedMaritim = Array.FindAll(eles_MaritimAu, x => x.Name == cartaporte20 + "Contenedor");

                    if (eles_ContenedMaritim.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor> csContenedMarits = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor>();

                        foreach (XElement item in eles_ContenedMaritim)
                        {
                            CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor csContenedorMaritim = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor();
                            csContenedorMaritim.MatriculaContenedor = GetAttributeValueStr(item, "MatriculaContenedor");
                            csContenedorMaritim.TipoContenedor = GetAttributeValueStr(item, "TipoContenedor");
                            csContenedorMaritim.NumPrecinto = GetAttributeValueStr(item, "NumPrecinto");
                            csContenedMarits.Add(csContenedorMaritim);
                        }
                        // Assigned only when at least one container exists.
                        csMaritim.Contenedor = csContenedMarits.ToArray();
                    }

                    csMercancias.TransporteMaritimo = csMaritim;
                }

                // Returned with whatever sections were found; missing modes stay null.
                return csMercancias;
            }
            catch (Exception ex)
            {
                // The prefix has no version suffix, matching the 1.0 helper's message.
                throw new Exception("GetCartaPorteMercancias: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns one entry for each TiposFigura child of FiguraTransporte, in document order;
        /// other children are ignored. Each entry gets its attributes, the first Domicilio child if
        /// any, and all PartesTransporte children.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura> GetFiguraTransporte20(XElement doc_FiguraTransporte)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura> listFigurasTrans = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura>();

                // Only 2.0-qualified TiposFigura children are mapped.
                foreach (XElement elem_tipofiguras in Array.FindAll(doc_FiguraTransporte.Elements().ToArray(), x => x.Name == cartaporte20 + "TiposFigura"))
                {
                    CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura csTiposFigura = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura();

                    // Created for each figure, so each figure's PartesTransporte stay separate.
                    List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte> listpartestrasn = new List<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte>();

                    // The figure type is kept as text, with no mapping to an enum.
                    csTiposFigura.TipoFigura = GetAttributeValueStr(elem_tipofiguras, "TipoFigura");
                    csTiposFigura.RFCFigura = GetAttributeValueStr(elem_tipofiguras, "RFCFigura");
                    csTiposFigura.NumLicencia = GetAttributeValueStr(elem_tipofiguras, "NumLicencia");
                    csTiposFigura.NombreFigura = GetAttributeValueStr(elem_tipofiguras, "NombreFigura");
                    csTiposFigura.NumRegIdTribFigura = GetAttributeValueStr(elem_tipofiguras, "NumRegIdTribFigura");
                    csTiposFigura.ResidenciaFiscalFigura = GetAttributeValueStr(elem_tipofiguras, "ResidenciaFiscalFigura");

                    // Snapshot of this figure's children, used for both the Domicilio and the
                    // PartesTransporte filters.
                    XElement[] eles_childs = elem_tipofiguras.Elements().ToArray();

                    // Only the first Domicilio is mapped even if several exist.
                    XElement[] eles_Domicilio = Array.FindAll(eles_childs, x => x.Name == cartaporte20 + "Domicilio");
                    if (eles_Domicilio.Length > 0)
                    {
                        csTiposFigura.Domicilio = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraDomicilio();
                        csTiposFigura.Domicilio.Calle = GetAttributeValueStr(eles_Domicilio[0], "Calle");
                        csTiposFigura.Domicilio.NumeroExterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroExterior");
                        csTiposFigura.Domicilio.NumeroInterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroInterior");
                        csTiposFigura.Domicilio.Colonia = GetAttributeValueStr(eles_Domicilio[0], "Colonia");
                        csTiposFigura.Domicilio.Localidad = GetAttributeValueStr(eles_Domicilio[0], "Localidad");
                        csTiposFigura.Domicilio.Referencia = GetAttributeValueStr(eles_Domicilio[0], "Referencia");
                        csTiposFigura.Domicilio.Municipio = GetAttributeValueStr(eles_Domicilio[0], "Municipio");
                        csTiposFigura.Domicilio.Estado = GetAttributeValueStr(eles_Domicilio[0], "Estado");
                        csTiposFigura.Domicilio.Pais = GetAttributeValueStr(eles_Domicilio[0], "Pais");
                        csTiposFigura.Domicilio.CodigoPostal = GetAttributeValueStr(eles_Domicilio[0], "CodigoPostal");
                    }

                    // Every PartesTransporte child gives one entry holding its ParteTransporte
                    // attribute.
                    XElement[] eles_PartesTransporte = Array.FindAll(eles_childs, x => x.Name == cartaporte20 + "PartesTransporte");

                    foreach (var item in eles_PartesTransporte)
                    {
                        CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte csparteTrasn = new CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte();
                        // The part key is copied as text.
                        csparteTrasn.ParteTransporte = GetAttributeValueStr(item, "ParteTransporte");

                        listpartestrasn.Add(csparteTrasn);
                    }

                    // Assigned unconditionally, so a figure without PartesTransporte gets an empty
                    // array rather than null, unlike most optional collections in this class.
                    csTiposFigura.PartesTransporte = listpartestrasn.ToArray();

                    listFigurasTrans.Add(csTiposFigura);
                }

                // No TiposFigura children gives an empty list.
                return listFigurasTrans;

            }
            catch (Exception ex)
            {
                // The message matches the 1.0 helper's prefix.
                throw new Exception("GetFiguraTransporte: " + ex.Message);
            }
        }

        #endregion


        #region Functions Cartas Porte 3.0

        /// <summary>
        /// Reads the 3.0 complement. The top-level steps match the 2.0 reader, and the 3.0
        /// differences sit mainly in the Mercancias helper. Returns null when no 3.0 CartaPorte is
        /// found, and prefixes errors with GetCartaPorte30.
        /// </summary>
        public CFDLib.Entities.Complementos.CartaPorte30.CartaPorte GetCartaPorte30(string xml)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte30.CartaPorte csCartaPorte = null;

                XElement doc_FiscXml;

                try
                {
                    doc_FiscXml = XElement.Parse(xml);
                }
                catch (Exception)
                {
                    // The parse error detail is dropped; only this fixed text reaches the caller,
                    // with the outer prefix.
                    throw new Exception("No fue posible obtener el elemento. Verificar el .XML");
                }

                // Same namespace order as GetVersion: cfdi 3 first, then cfdi 4.
                XElement ele_Complemento = doc_FiscXml.Element(cfdi + "Complemento");

                if (ele_Complemento == null)
                {
                    ele_Complemento = doc_FiscXml.Element(cfdi4 + "Complemento");
                }

                if (ele_Complemento != null)
                {
                    // Only the 3.0-qualified CartaPorte is considered.
                    XElement ele_cartaPortee = ele_Complemento.Element(cartaporte30 + "CartaPorte");

                    if (ele_cartaPortee != null)
                    {
                        csCartaPorte = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorte();
                        // Version is copied as text and not compared with "3.0".
                        csCartaPorte.Version = GetAttributeValueStr(ele_cartaPortee, "Version");

                        // A non-blank TranspInternac maps to Sí only when it upper-cases to "SÍ";
                        // anything else gives No.
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "TranspInternac")))
                            csCartaPorte.TranspInternac = ((GetAttributeValueStr(ele_cartaPortee, "TranspInternac").ToUpper() == CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTranspInternac.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTranspInternac.Sí : CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTranspInternac.No);
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc")))
                        {
                            csCartaPorte.EntradaSalidaMerc = ((GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc").ToUpper() == CFDLib.Entities.Complementos.CartaPorte30.CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte30.CartaPorteEntradaSalidaMerc.Entrada : CFDLib.Entities.Complementos.CartaPorte30.CartaPorteEntradaSalidaMerc.Salida);
                            csCartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(csCartaPorte.EntradaSalidaMerc.ToString()) ? false : true;
                        }
                        // The country field is copied as text.
                        csCartaPorte.PaisOrigenDestino = GetAttributeValueStr(ele_cartaPortee, "PaisOrigenDestino");
                        csCartaPorte.ViaEntradaSalida = GetAttributeValueStr(ele_cartaPortee, "ViaEntradaSalida");
                        csCartaPorte.TotalDistRec = GetAttributeValueDecimal(ele_cartaPortee, "TotalDistRec");
                        // Positive distance sets the flag; 0 or absent clears it.
                        csCartaPorte.TotalDistRecSpecified = (csCartaPorte.TotalDistRec > decimal.Zero) ? true : false;

                        XElement ele_Ubicaciones = ele_cartaPortee.Element(cartaporte30 + "Ubicaciones");
                        if (ele_Ubicaciones != null)
                        {
                            // Locations are read by the 3.0 helper into an array.
                            csCartaPorte.Ubicaciones = GetCartaPorteUbicacion30(ele_Ubicaciones).ToArray();
                        }

                        XElement ele_Mercancias = ele_cartaPortee.Element(cartaporte30 + "Mercancias");
                        if (ele_Mercancias != null)
                        {
                            // The single Mercancias element is read by the 3.0 helper.
                            csCartaPorte.Mercancias = GetCartaPorteMercancias30(ele_Mercancias);
                        }

                        XElement ele_FiguraTransporte = ele_cartaPortee.Element(cartaporte30 + "FiguraTransporte");
                        if (ele_FiguraTransporte != null)
                        {
                            // The figures are turned into an array; none gives an empty array.
                            csCartaPorte.FiguraTransporte = GetFiguraTransporte30(ele_FiguraTransporte).ToArray();
                        }
                    }
                }

                // Null when the complement is absent.
                return csCartaPorte;
            }
            catch (Exception ex)
            {
                // The prefix names the version, unlike the 1.0 and 2.0 readers.
                throw new Exception("GetCartaPorte30: " + ex.Message);
            }
        }

        /// <summary>
        /// 3.0 locations have the same flat shape as 2.0, mapped into the CartaPorte30 types and
        /// looked up in the 3.0 namespace.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion> GetCartaPorteUbicacion30(XElement doc_Ubicaciones)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion> csUbicaciones = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion>();

                // Each child node of Ubicaciones yields one entry, in order.
                foreach (XNode item in doc_Ubicaciones.Nodes())
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion csUbicacion = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion();
                    // Parse round trip gives a standalone element with its names intact.
                    XElement doc_Ubicacion = XElement.Parse(item.ToString());

                    string tipoUbicacion = GetAttributeValueStr(doc_Ubicacion, "TipoUbicacion");

                    if (!string.IsNullOrWhiteSpace(tipoUbicacion))
                    {
                        // "DESTINO" after upper-casing gives Destino; any other non-blank value
                        // gives Origen; a blank value leaves the default.
                        csUbicacion.TipoUbicacion = (tipoUbicacion.ToUpper() == CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionTipoUbicacion.Destino.ToString().ToUpper() ? CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionTipoUbicacion.Destino : CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionTipoUbicacion.Origen);
                    }
                    csUbicacion.IDUbicacion = GetAttributeValueStr(doc_Ubicacion, "IDUbicacion");
                    csUbicacion.RFCRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "RFCRemitenteDestinatario");
                    csUbicacion.NombreRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "NombreRemitenteDestinatario");
                    csUbicacion.NumRegIdTrib = GetAttributeValueStr(doc_Ubicacion, "NumRegIdTrib");
                    csUbicacion.ResidenciaFiscal = GetAttributeValueStr(doc_Ubicacion, "ResidenciaFiscal");
                    csUbicacion.NumEstacion = GetAttributeValueStr(doc_Ubicacion, "NumEstacion");
                    csUbicacion.NombreEstacion = GetAttributeValueStr(doc_Ubicacion, "NombreEstacion");

                    // Presence of NavegacionTrafico, not its value, sets the flag.
                    XAttribute att_NavegacionTrafico = doc_Ubicacion.Attribute("NavegacionTrafico");

                    if (att_NavegacionTrafico != null)
                    {
                        // Altura only for a case-insensitive match, otherwise Autotransporte.
                        csUbicacion.NavegacionTrafico = ((att_NavegacionTrafico.Value.ToString().ToUpper() == CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionNavegacionTrafico.Altura.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionNavegacionTrafico.Altura : CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionNavegacionTrafico.Autotransporte);
                        csUbicacion.NavegacionTraficoSpecified = true;
                    }
                    else
                    {
                        csUbicacion.NavegacionTraficoSpecified = false;
                    }
                    // The departure or arrival time is copied unparsed.
                    csUbicacion.FechaHoraSalidaLlegada = GetAttributeValueStr(doc_Ubicacion, "FechaHoraSalidaLlegada");
                    csUbicacion.TipoEstacion = GetAttributeValueStr(doc_Ubicacion, "TipoEstacion");
                    csUbicacion.DistanciaRecorrida = GetAttributeValueDecimal(doc_Ubicacion, "DistanciaRecorrida");
                    // The distance flag follows the greater-than-zero rule.
                    csUbicacion.DistanciaRecorridaSpecified = (csUbicacion.DistanciaRecorrida > decimal.Zero) ? true : false;

                    XElement ele_Domicilio = doc_Ubicacion.Element(cartaporte30 + "Domicilio");

                    if (ele_Domicilio != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionDomicilio csUbicaDomicilio = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacionDomicilio();
                        csUbicaDomicilio.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                        csUbicaDomicilio.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                        csUbicaDomicilio.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                        csUbicaDomicilio.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                        csUbicaDomicilio.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                        csUbicaDomicilio.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                        csUbicaDomicilio.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                        csUbicaDomicilio.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                        csUbicaDomicilio.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                        csUbicaDomicilio.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                        csUbicacion.Domicilio = csUbicaDomicilio;
                    }

                    // Added whether or not a Domicilio exists.
                    csUbicaciones.Add(csUbicacion);
                }
                return csUbicaciones;
            }
            catch (Exception ex)
            {
                // Prefix names the 3.0 helper.
                throw new Exception("GetCartaPorteUbicacion30: " + ex.Message);
            }
        }

        /// <summary>
        /// 3.0 goods mapping. It adds LogisticaInversaRecoleccionDevolucion as a boolean, many
        /// per-item regulatory attributes, DocumentacionAduanera in place of Pedimentos,
        /// PesoBrutoVehicular on the vehicle, and Puntal and PermisoTempNavegacion on the maritime
        /// block.
        /// </summary>
        private CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercancias GetCartaPorteMercancias30(XElement doc_Mercancias)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercancias csMercancias = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercancias();
                List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercancia> csMercs = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercancia>();
                // Gross total weight as decimal; no Specified flag is set for it here.
                csMercancias.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                csMercancias.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                csMercancias.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                // The declared count is not checked against the children.
                csMercancias.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                csMercancias.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");
                // Compared with the literal "SÍ" after ToUpper, which follows the current culture:
                // "Sí" or "sí" gives true, while "Si" without the accent, "No", an empty string or
                // a missing attribute all give false.
                if (GetAttributeValueStr(doc_Mercancias, "LogisticaInversaRecoleccionDevolucion").ToUpper() == "SÍ")//3.0 cambio el valor de sí, no
                {
                    csMercancias.LogisticaInversaRecoleccionDevolucion = true;
                }
                else
                {
                    csMercancias.LogisticaInversaRecoleccionDevolucion = false;
                }
                // Unlike PesoNetoTotal, PesoBrutoTotal gets no flag assignment here.
                csMercancias.PesoNetoTotalSpecified = (csMercancias.PesoNetoTotal > decimal.Zero) ? true : false;

                // Single snapshot reused for every name filter below.
                XElement[] eles_Child = doc_Mercancias.Elements().ToArray();

                // Only 3.0-qualified Mercancia children are mapped, in document order.
                foreach (XElement item in Array.FindAll(eles_Child, x => x.Name == cartaporte30 + "Mercancia"))
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercancia csMerc = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercancia();

                    csMerc.BienesTransp = GetAttributeValueStr(item, "BienesTransp");
                    csMerc.ClaveSTCC = GetAttributeValueStr(item, "ClaveSTCC");
                    csMerc.Descripcion = GetAttributeValueStr(item, "Descripcion");
                    // Cantidad has no flag in this version; absent or unparsable gives 0.
                    csMerc.Cantidad = GetAttributeValueDecimal(item, "Cantidad");
                    csMerc.ClaveUnidad = GetAttributeValueStr(item, "ClaveUnidad");
                    csMerc.Unidad = GetAttributeValueStr(item, "Unidad");
                    csMerc.Dimensiones = GetAttributeValueStr(item, "Dimensiones");

                    // Blank MaterialPeligroso leaves the value and the flag untouched.
                    if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(item, "MaterialPeligroso")))
                    {
                        csMerc.MaterialPeligroso = ((GetAttributeValueStr(item, "MaterialPeligroso").ToUpper() == CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí : CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaMaterialPeligroso.No);
                        csMerc.MaterialPeligrosoSpecified = (string.IsNullOrWhiteSpace(csMerc.MaterialPeligroso.ToString()) ? false : true);
                    }
                    csMerc.CveMaterialPeligroso = GetAttributeValueStr(item, "CveMaterialPeligroso");
                    csMerc.Embalaje = GetAttributeValueStr(item, "Embalaje");
                    csMerc.DescripEmbalaje = GetAttributeValueStr(item, "DescripEmbalaje");
                    // PesoEnKg missing gives 0; "850.5" gives 850.5.
                    csMerc.PesoEnKg = GetAttributeValueDecimal(item, "PesoEnKg");
                    csMerc.ValorMercancia = GetAttributeValueDecimal(item, "ValorMercancia");
                    csMerc.Moneda = GetAttributeValueStr(item, "Moneda");
                    csMerc.FraccionArancelaria = GetAttributeValueStr(item, "FraccionArancelaria");
                    csMerc.UUIDComercioExt = GetAttributeValueStr(item, "UUIDComercioExt");

                    //3.0 atributos nuevos
                    csMerc.SectorCOFEPRIS = GetAttributeValueStr(item, "SectorCOFEPRIS");
                    // The regulatory attributes are all strings; absent ones become empty strings,
                    // not null.
                    csMerc.NombreIngredienteActivo = GetAttributeValueStr(item, "NombreIngredienteActivo");
                    csMerc.NomQuimico = GetAttributeValueStr(item, "NomQuimico");
                    csMerc.DenominacionGenericaProd = GetAttributeValueStr(item, "DenominacionGenericaProd");
                    csMerc.DenominacionDistintivaProd = GetAttributeValueStr(item, "DenominacionDistintivaProd");
                    csMerc.Fabricante = GetAttributeValueStr(item, "Fabricante");
                    // The expiry date is kept as text without parsing.
                    csMerc.FechaCaducidad = GetAttributeValueStr(item, "FechaCaducidad");
                    csMerc.LoteMedicamento = GetAttributeValueStr(item, "LoteMedicamento");
                    csMerc.FormaFarmaceutica = GetAttributeValueStr(item, "FormaFarmaceutica");
                    csMerc.CondicionesEspTransp = GetAttributeValueStr(item, "CondicionesEspTransp");
                    csMerc.RegistroSanitarioFolioAutorizacion = GetAttributeValueStr(item, "RegistroSanitarioFolioAutorizacion");
                    csMerc.PermisoImportacion = GetAttributeValueStr(item, "PermisoImportacion");
                    // Import folio copied as text.
                    csMerc.FolioImpoVUCEM = GetAttributeValueStr(item, "FolioImpoVUCEM");
                    csMerc.NumCAS = GetAttributeValueStr(item, "NumCAS");
                    csMerc.RazonSocialEmpImp = GetAttributeValueStr(item, "RazonSocialEmpImp");
                    csMerc.NumRegSanPlagCOFEPRIS = GetAttributeValueStr(item, "NumRegSanPlagCOFEPRIS");
                    csMerc.DatosFabricante = GetAttributeValueStr(item, "DatosFabricante");
                    csMerc.DatosFormulador = GetAttributeValueStr(item, "DatosFormulador");
                    csMerc.DatosMaquilador = GetAttributeValueStr(item, "DatosMaquilador");
                    csMerc.UsoAutorizado = GetAttributeValueStr(item, "UsoAutorizado");
                    csMerc.TipoMateria = GetAttributeValueStr(item, "TipoMateria");
                    // The last of the text attributes; none of them has a Specified flag.
                    csMerc.DescripcionMateria = GetAttributeValueStr(item, "DescripcionMateria");

                    //3.0 DocumentacionAduanera
                    XElement[] eles_Mercancia = item.Elements().ToArray();

                    // Each DocumentacionAduanera child becomes one entry with its four attributes.
                    XElement[] eles_DocumentacionAduanera = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte30 + "DocumentacionAduanera");

                    // The array is assigned only when at least one customs document exists.
                    if (eles_DocumentacionAduanera.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDocumentacionAduanera> csDocumentacionAduanera = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDocumentacionAduanera>();

                        foreach (XElement item_DocumentacionAduanera in eles_DocumentacionAduanera)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDocumentacionAduanera csDocumentacionAduanera2 = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDocumentacionAduanera();

                            // All four customs fields are strings, empty when absent.
                            csDocumentacionAduanera2.TipoDocumento = GetAttributeValueStr(item_DocumentacionAduanera, "TipoDocumento");
                            csDocumentacionAduanera2.NumPedimento = GetAttributeValueStr(item_DocumentacionAduanera, "NumPedimento");
                            csDocumentacionAduanera2.IdentDocAduanero = GetAttributeValueStr(item_DocumentacionAduanera, "IdentDocAduanero");
                            csDocumentacionAduanera2.RFCImpo = GetAttributeValueStr(item_DocumentacionAduanera, "RFCImpo");

                            csDocumentacionAduanera.Add(csDocumentacionAduanera2);
                        }

                        // Left null for items without customs documents.
                        csMerc.DocumentacionAduanera = csDocumentacionAduanera.ToArray();
                    }
                    //3.0 DocumentacionAduanera


                    XElement[] eles_GuiasIdentificacion = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte30 + "GuiasIdentificacion");

                    // Guides are read only when present; otherwise GuiasIdentificacion stays null.
                    if (eles_GuiasIdentificacion.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaGuiasIdentificacion> csGuiasIdentificacion = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaGuiasIdentificacion>();

                        foreach (XElement item_GuiIden in eles_GuiasIdentificacion)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaGuiasIdentificacion csGuiaIdentif = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaGuiasIdentificacion();

                            csGuiaIdentif.NumeroGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "NumeroGuiaIdentificacion");
                            csGuiaIdentif.DescripGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "DescripGuiaIdentificacion");
                            // The guide weight goes through the decimal helper, 0 when absent.
                            csGuiaIdentif.PesoGuiaIdentificacion = GetAttributeValueDecimal(item_GuiIden, "PesoGuiaIdentificacion");

                            csGuiasIdentificacion.Add(csGuiaIdentif);
                        }

                        csMerc.GuiasIdentificacion = csGuiasIdentificacion.ToArray();
                    }

                    // Quantity-per-route entries come from the same per-item snapshot.
                    XElement[] eles_CantidadTransporta = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte30 + "CantidadTransporta");

                    if (eles_CantidadTransporta.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaCantidadTransporta> csCantTransps = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaCantidadTransporta>();

                        foreach (XElement item_CantTransp in eles_CantidadTransporta)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaCantidadTransporta csCantTransp = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaCantidadTransporta();

                            // "10" gives 10m; a blank value gives 0.
                            csCantTransp.Cantidad = GetAttributeValueDecimal(item_CantTransp, "Cantidad");
                            csCantTransp.IDOrigen = GetAttributeValueStr(item_CantTransp, "IDOrigen");
                            csCantTransp.IDDestino = GetAttributeValueStr(item_CantTransp, "IDDestino");
                            csCantTransp.CvesTransporte = GetAttributeValueStr(item_CantTransp, "CvesTransporte");

                            csCantTransps.Add(csCantTransp);
                        }

                        csMerc.CantidadTransporta = csCantTransps.ToArray();
                    }

                    // The first DetalleMercancia only.
                    XElement ele_DetalleMercancia = item.Element(cartaporte30 + "DetalleMercancia");

                    if (ele_DetalleMercancia != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDetalleMercancia csDetalle = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasMercanciaDetalleMercancia();

                        csDetalle.UnidadPesoMerc = GetAttributeValueStr(ele_DetalleMercancia, "UnidadPesoMerc");
                        csDetalle.PesoBruto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoBruto");
                        csDetalle.PesoNeto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoNeto");
                        csDetalle.PesoTara = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoTara");
                        csDetalle.NumPiezas = GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas");
                        // Flag true only for a positive piece count.
                        csDetalle.NumPiezasSpecified = (GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas") > 0) ? true : false;
                        csMerc.DetalleMercancia = csDetalle;
                    }

                    csMercs.Add(csMerc);
                }
                // An empty array when no Mercancia children exist.
                csMercancias.Mercancia = csMercs.ToArray();

                //////////////////////////////////////////////////////////////////////////////////////////////////////
                //// CARTA PORTE 3.0

                XElement[] ele_Autotranspotes = Array.FindAll(eles_Child, x => x.Name == cartaporte30 + "Autotransporte");

                // The road block requires exactly one Autotransporte child.
                if (ele_Autotranspotes.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporte csAutotransp = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporte();
                    csAutotransp.PermSCT = GetAttributeValueStr(ele_Autotranspotes[0], "PermSCT");
                    // Permit number copied as text.
                    csAutotransp.NumPermisoSCT = GetAttributeValueStr(ele_Autotranspotes[0], "NumPermisoSCT");

                    // Vehicle identification is optional.
                    XElement ele_IdVehicular = ele_Autotranspotes[0].Element(cartaporte30 + "IdentificacionVehicular");

                    if (ele_IdVehicular != null)
                    {
                        csAutotransp.IdentificacionVehicular = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteIdentificacionVehicular();
                        csAutotransp.IdentificacionVehicular.ConfigVehicular = GetAttributeValueStr(ele_IdVehicular, "ConfigVehicular");
                        csAutotransp.IdentificacionVehicular.PlacaVM = GetAttributeValueStr(ele_IdVehicular, "PlacaVM");
                        csAutotransp.IdentificacionVehicular.AnioModeloVM = GetAttributeValueInt(ele_IdVehicular, "AnioModeloVM");
                        // Vehicle gross weight is read as a decimal and gives 0 when absent; no
                        // Specified flag is set for it here.
                        csAutotransp.IdentificacionVehicular.PesoBrutoVehicular = GetAttributeValueDecimal(ele_IdVehicular, "PesoBrutoVehicular");
                    }

                    // Only the first Seguros child is read.
                    XElement ele_Seguros = ele_Autotranspotes[0].Element(cartaporte30 + "Seguros");

                    if (ele_Seguros != null)
                    {
                        csAutotransp.Seguros = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteSeguros();
                        csAutotransp.Seguros.AseguraRespCivil = GetAttributeValueStr(ele_Seguros, "AseguraRespCivil");
                        csAutotransp.Seguros.PolizaRespCivil = GetAttributeValueStr(ele_Seguros, "PolizaRespCivil");
                        csAutotransp.Seguros.AseguraMedAmbiente = GetAttributeValueStr(ele_Seguros, "AseguraMedAmbiente");
                        csAutotransp.Seguros.PolizaMedAmbiente = GetAttributeValueStr(ele_Seguros, "PolizaMedAmbiente");
                        csAutotransp.Seguros.AseguraCarga = GetAttributeValueStr(ele_Seguros, "AseguraCarga");
                        csAutotransp.Seguros.PolizaCarga = GetAttributeValueStr(ele_Seguros, "PolizaCarga");
                        // The premium is the only decimal in Seguros; "1500" gives 1500, absent
                        // gives 0.
                        csAutotransp.Seguros.PrimaSeguro = GetAttributeValueDecimal(ele_Seguros, "PrimaSeguro");
                    }

                    // Trailers from every Remolques container are flattened into one list.
                    XElement[] eles_Remolques = ele_Autotranspotes[0].Elements(cartaporte30 + "Remolques").Elements(cartaporte30 + "Remolque").ToArray();

                    if (eles_Remolques.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteRemolque> csRemolques = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteRemolque>();
                        foreach (XElement item in eles_Remolques)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteRemolque csRemolque = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteRemolque();
                            csRemolque.SubTipoRem = GetAttributeValueStr(item, "SubTipoRem");
                            csRemolque.Placa = GetAttributeValueStr(item, "Placa");
                            csRemolques.Add(csRemolque);
                        }
                        csAutotransp.Remolques = csRemolques.ToArray();
                    }

                    // Attached whether or not its optional parts were found.
                    csMercancias.Autotransporte = csAutotransp;
                }

                // The air block is read only for exactly one occurrence.
                XElement[] ele_TransporteAereos = Array.FindAll(eles_Child, x => x.Name == cartaporte30 + "TransporteAereo");

                if (ele_TransporteAereos.Length == 1)
                {
                    csMercancias.TransporteAereo = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteAereo();
                    csMercancias.TransporteAereo.PermSCT = GetAttributeValueStr(ele_TransporteAereos[0], "PermSCT");
                    csMercancias.TransporteAereo.NumPermisoSCT = GetAttributeValueStr(ele_TransporteAereos[0], "NumPermisoSCT");
                    csMercancias.TransporteAereo.MatriculaAeronave = GetAttributeValueStr(ele_TransporteAereos[0], "MatriculaAeronave");
                    csMercancias.TransporteAereo.NombreAseg = GetAttributeValueStr(ele_TransporteAereos[0], "NombreAseg");
                    csMercancias.TransporteAereo.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteAereos[0], "NumPolizaSeguro");
                    csMercancias.TransporteAereo.NumeroGuia = GetAttributeValueStr(ele_TransporteAereos[0], "NumeroGuia");
                    csMercancias.TransporteAereo.LugarContrato = GetAttributeValueStr(ele_TransporteAereos[0], "LugarContrato");
                    csMercancias.TransporteAereo.CodigoTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "CodigoTransportista");
                    csMercancias.TransporteAereo.RFCEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "RFCEmbarcador");
                    csMercancias.TransporteAereo.NumRegIdTribEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "NumRegIdTribEmbarc");
                    csMercancias.TransporteAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "ResidenciaFiscalEmbarc");
                    csMercancias.TransporteAereo.NombreEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "NombreEmbarcador");
                }

                // The rail block is read only for exactly one occurrence.
                XElement[] ele_TransporteFerr = Array.FindAll(eles_Child, x => x.Name == cartaporte30 + "TransporteFerroviario");

                if (ele_TransporteFerr.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviario csFerrov = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviario();
                    csFerrov.TipoDeServicio = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeServicio");
                    // Traffic type copied as text.
                    csFerrov.TipoDeTrafico = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeTrafico");
                    csFerrov.NombreAseg = GetAttributeValueStr(ele_TransporteFerr[0], "NombreAseg");
                    csFerrov.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteFerr[0], "NumPolizaSeguro");

                    XElement[] eles_FerrovAux = ele_TransporteFerr[0].Elements().ToArray();

                    // Cars are the direct Carro children.
                    XElement[] eles_CarrosFerrov = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte30 + "Carro");

                    if (eles_CarrosFerrov.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarro> csCarrosFerrov = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarro>();

                        foreach (XElement itemCarros in eles_CarrosFerrov)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarro csCarroFerr = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarro();
                            csCarroFerr.TipoCarro = GetAttributeValueStr(itemCarros, "TipoCarro");
                            csCarroFerr.MatriculaCarro = GetAttributeValueStr(itemCarros, "MatriculaCarro");
                            csCarroFerr.GuiaCarro = GetAttributeValueStr(itemCarros, "GuiaCarro");
                            // Net tons as decimal, 0 when absent.
                            csCarroFerr.ToneladasNetasCarro = GetAttributeValueDecimal(itemCarros, "ToneladasNetasCarro");

                            XElement[] eles_CarroAux = itemCarros.Elements().ToArray();

                            // Containers are looked up under each car.
                            XElement[] eles_Contenedores = Array.FindAll(eles_CarroAux, x => x.Name == cartaporte30 + "Contenedor");

                            if (eles_Contenedores.Length > 0)
                            {
                                List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarroContenedor> csContenedors = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();
                                foreach (XElement itemContenedor in eles_Contenedores)
                                {
                                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarroContenedor csContenedor = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarroContenedor();
                                    csContenedor.TipoContenedor = GetAttributeValueStr(itemContenedor, "TipoContenedor");
                                    csContenedor.PesoContenedorVacio = GetAttributeValueDecimal(itemContenedor, "PesoContenedorVacio");
                                    csContenedor.PesoNetoMercancia = GetAttributeValueDecimal(itemContenedor, "PesoNetoMercancia");
                                    csContenedors.Add(csContenedor);
                                }

                                csCarroFerr.Contenedor = csContenedors.ToArray();
                            }

                            csCarrosFerrov.Add(csCarroFerr);
                        }

                        csFerrov.Carro = csCarrosFerrov.ToArray();

                    }

                    // Trackage rights come from the rail block's own child snapshot.
                    XElement[] eles_DerechosDePaso = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte30 + "DerechosDePaso");

                    if (eles_DerechosDePaso.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> csDerechosDePaso = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        foreach (XElement item in eles_DerechosDePaso)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso csDerechoDePaso = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();

                            csDerechoDePaso.TipoDerechoDePaso = GetAttributeValueStr(item, "TipoDerechoDePaso");
                            csDerechoDePaso.KilometrajePagado = GetAttributeValueDecimal(item, "KilometrajePagado");

                            csDerechosDePaso.Add(csDerechoDePaso);
                        }

                        csFerrov.DerechosDePaso = csDerechosDePaso.ToArray();
                    }

                    csMercancias.TransporteFerroviario = csFerrov;
                }

                // The maritime block is read only for exactly one occurrence.
                XElement[] ele_TransporteMaritimos = Array.FindAll(eles_Child, x => x.Name == cartaporte30 + "TransporteMaritimo");

                if (ele_TransporteMaritimos.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimo csMaritim = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimo();
                    csMaritim.PermSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermSCT");
                    csMaritim.NumPermisoSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPermisoSCT");
                    csMaritim.NombreAseg = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAseg");
                    csMaritim.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPolizaSeguro");
                    csMaritim.TipoEmbarcacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoEmbarcacion");
                    csMaritim.Matricula = GetAttributeValueStr(ele_TransporteMaritimos[0], "Matricula");
                    csMaritim.NumeroOMI = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumeroOMI");
                    // The year through the integer helper; "2005" gives 2005.
                    csMaritim.AnioEmbarcacion = GetAttributeValueInt(ele_TransporteMaritimos[0], "AnioEmbarcacion");
                    csMaritim.NombreEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreEmbarc");
                    csMaritim.NacionalidadEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NacionalidadEmbarc");
                    // Gross tonnage, 0 when absent.
                    csMaritim.UnidadesDeArqBruto = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "UnidadesDeArqBruto");
                    csMaritim.TipoCarga = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoCarga");
                    csMaritim.Eslora = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Eslora");
                    csMaritim.Manga = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Manga");
                    // Draught as decimal; its flag is set below.
                    csMaritim.Calado = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Calado");
                    csMaritim.LineaNaviera = GetAttributeValueStr(ele_TransporteMaritimos[0], "LineaNaviera");
                    csMaritim.NombreAgenteNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAgenteNaviero");
                    csMaritim.NumAutorizacionNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumAutorizacionNaviero");
                    csMaritim.NumViaje = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumViaje");
                    csMaritim.NumConocEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumConocEmbarc");
                    // Puntal is a decimal with the zero default and gets no flag here.
                    csMaritim.Puntal = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Puntal");
                    // The temporary navigation permit is copied as text.
                    csMaritim.PermisoTempNavegacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermisoTempNavegacion");
                    csMaritim.AnioEmbarcacionSpecified = (string.IsNullOrWhiteSpace(csMaritim.AnioEmbarcacion.ToString()) ? false : true);
                    // The dimension flags use the greater-than-zero rule; Calado="0" leaves
                    // CaladoSpecified false.
                    csMaritim.CaladoSpecified = (csMaritim.Calado > decimal.Zero) ? true : false;
                    csMaritim.EsloraSpecified = (csMaritim.Eslora > decimal.Zero) ? true : false;
                    csMaritim.MangaSpecified = (csMaritim.Manga > decimal.Zero) ? true : false;

                    XElement[] eles_MaritimAu = ele_TransporteMaritimos[0].Elements().ToArray();

                    // Direct Contenedor children of the maritime block.
                    XElement[] eles_ContenedMaritim = Array.FindAll(eles_MaritimAu, x => x.Name == cartaporte30 + "Contenedor");

                    if (eles_ContenedMaritim.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimoContenedor> csContenedMarits = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimoContenedor>();

                        foreach (XElement item in eles_ContenedMaritim)
                        {
                            CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimoContenedor csContenedorMaritim = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteMaritimoContenedor();
                            csContenedorMaritim.MatriculaContenedor = GetAttributeValueStr(item, "MatriculaContenedor");
                            csContenedorMaritim.TipoContenedor = GetAttributeValueStr(item, "TipoContenedor");
                            csContenedorMaritim.NumPrecinto = GetAttributeValueStr(item, "NumPrecinto");
                            csContenedMarits.Add(csContenedorMaritim);
                        }
                        csMaritim.Contenedor = csContenedMarits.ToArray();
                    }

                    csMercancias.TransporteMaritimo = csMaritim;
                }

                // Missing transport modes stay null.
                return csMercancias;

            }
            catch (Exception ex)
            {
                // Prefix names the 3.0 helper.
                throw new Exception("GetCartaPorteMercancias30: " + ex.Message);
            }
        }

        /// <summary>
        /// Same mapping as the 2.0 figure reader, using the 3.0 namespace and types: one entry per
        /// TiposFigura, the first Domicilio, and every PartesTransporte.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura> GetFiguraTransporte30(XElement doc_FiguraTransporte)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura> listFigurasTrans = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura>();

                // Non-TiposFigura children of FiguraTransporte are ignored.
                foreach (XElement elem_tipofiguras in Array.FindAll(doc_FiguraTransporte.Elements().ToArray(), x => x.Name == cartaporte30 + "TiposFigura"))
                {
                    CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura csTiposFigura = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura();

                    List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte> listpartestrasn = new List<CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte>();

                    csTiposFigura.TipoFigura = GetAttributeValueStr(elem_tipofiguras, "TipoFigura");
                    csTiposFigura.RFCFigura = GetAttributeValueStr(elem_tipofiguras, "RFCFigura");
                    csTiposFigura.NumLicencia = GetAttributeValueStr(elem_tipofiguras, "NumLicencia");
                    csTiposFigura.NombreFigura = GetAttributeValueStr(elem_tipofiguras, "NombreFigura");
                    csTiposFigura.NumRegIdTribFigura = GetAttributeValueStr(elem_tipofiguras, "NumRegIdTribFigura");
                    csTiposFigura.ResidenciaFiscalFigura = GetAttributeValueStr(elem_tipofiguras, "ResidenciaFiscalFigura");

                    XElement[] eles_childs = elem_tipofiguras.Elements().ToArray();

                    // Only the first Domicilio is mapped.
                    XElement[] eles_Domicilio = Array.FindAll(eles_childs, x => x.Name == cartaporte30 + "Domicilio");
                    if (eles_Domicilio.Length > 0)
                    {
                        csTiposFigura.Domicilio = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraDomicilio();
                        csTiposFigura.Domicilio.Calle = GetAttributeValueStr(eles_Domicilio[0], "Calle");
                        csTiposFigura.Domicilio.NumeroExterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroExterior");
                        csTiposFigura.Domicilio.NumeroInterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroInterior");
                        csTiposFigura.Domicilio.Colonia = GetAttributeValueStr(eles_Domicilio[0], "Colonia");
                        csTiposFigura.Domicilio.Localidad = GetAttributeValueStr(eles_Domicilio[0], "Localidad");
                        csTiposFigura.Domicilio.Referencia = GetAttributeValueStr(eles_Domicilio[0], "Referencia");
                        csTiposFigura.Domicilio.Municipio = GetAttributeValueStr(eles_Domicilio[0], "Municipio");
                        csTiposFigura.Domicilio.Estado = GetAttributeValueStr(eles_Domicilio[0], "Estado");
                        csTiposFigura.Domicilio.Pais = GetAttributeValueStr(eles_Domicilio[0], "Pais");
                        csTiposFigura.Domicilio.CodigoPostal = GetAttributeValueStr(eles_Domicilio[0], "CodigoPostal");
                    }

                    // Each PartesTransporte child gives one entry.
                    XElement[] eles_PartesTransporte = Array.FindAll(eles_childs, x => x.Name == cartaporte30 + "PartesTransporte");

                    foreach (var item in eles_PartesTransporte)
                    {
                        CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte csparteTrasn = new CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte();
                        csparteTrasn.ParteTransporte = GetAttributeValueStr(item, "ParteTransporte");

                        listpartestrasn.Add(csparteTrasn);
                    }

                    // Always assigned, so no parts gives an empty array.
                    csTiposFigura.PartesTransporte = listpartestrasn.ToArray();

                    listFigurasTrans.Add(csTiposFigura);
                }

                return listFigurasTrans;

            }
            catch (Exception ex)
            {
                // Prefix names the 3.0 helper.
                throw new Exception("GetFiguraTransporte30: " + ex.Message);
            }
        }
        #endregion


        #region Functions Cartas Porte 3.1

        /// <summary>
        /// Reads the 3.1 complement. It adds IdCCP on the root and a RegimenesAduaneros list read
        /// between Ubicaciones and Mercancias; the rest follows the 3.0 reader. Returns null when
        /// no 3.1 CartaPorte is found.
        /// </summary>
        public CFDLib.Entities.Complementos.CartaPorte31.CartaPorte GetCartaPorte31(string xml)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte31.CartaPorte csCartaPorte = null;

                XElement doc_FiscXml;

                try
                {
                    doc_FiscXml = XElement.Parse(xml);
                }
                catch (Exception)
                {
                    // Parse detail dropped; fixed text only.
                    throw new Exception("No fue posible obtener el elemento. Verificar el .XML");
                }

                // cfdi 3 first, cfdi 4 as fallback, as in GetVersion.
                XElement ele_Complemento = doc_FiscXml.Element(cfdi + "Complemento");

                if (ele_Complemento == null)
                {
                    ele_Complemento = doc_FiscXml.Element(cfdi4 + "Complemento");
                }

                if (ele_Complemento != null)
                {
                    // Only the 3.1-qualified CartaPorte is considered.
                    XElement ele_cartaPortee = ele_Complemento.Element(cartaporte31 + "CartaPorte");

                    if (ele_cartaPortee != null)
                    {
                        csCartaPorte = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorte();
                        csCartaPorte.Version = GetAttributeValueStr(ele_cartaPortee, "Version");
                        // IdCCP is copied as text, with no format check.
                        csCartaPorte.IdCCP = GetAttributeValueStr(ele_cartaPortee, "IdCCP");

                        // Non-blank TranspInternac gives Sí only for a case-insensitive "Sí";
                        // otherwise No.
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "TranspInternac")))
                            csCartaPorte.TranspInternac = ((GetAttributeValueStr(ele_cartaPortee, "TranspInternac").ToUpper() == CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí : CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.No);
                        if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc")))
                        {
                            csCartaPorte.EntradaSalidaMerc = ((GetAttributeValueStr(ele_cartaPortee, "EntradaSalidaMerc").ToUpper() == CFDLib.Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Entrada : CFDLib.Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Salida);
                            csCartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(csCartaPorte.EntradaSalidaMerc.ToString()) ? false : true;
                        }
                        // Country copied as text.
                        csCartaPorte.PaisOrigenDestino = GetAttributeValueStr(ele_cartaPortee, "PaisOrigenDestino");
                        csCartaPorte.ViaEntradaSalida = GetAttributeValueStr(ele_cartaPortee, "ViaEntradaSalida");
                        csCartaPorte.TotalDistRec = GetAttributeValueDecimal(ele_cartaPortee, "TotalDistRec");
                        // Flag true only for a positive total distance.
                        csCartaPorte.TotalDistRecSpecified = (csCartaPorte.TotalDistRec > decimal.Zero) ? true : false;

                        XElement ele_Ubicaciones = ele_cartaPortee.Element(cartaporte31 + "Ubicaciones");
                        if (ele_Ubicaciones != null)
                        {
                            csCartaPorte.Ubicaciones = GetCartaPorteUbicacion31(ele_Ubicaciones).ToArray();
                        }

                        // Optional; when absent, RegimenesAduaneros keeps its default.
                        XElement ele_RegimenesAduaneros = ele_cartaPortee.Element(cartaporte31 + "RegimenesAduaneros");
                        if (ele_RegimenesAduaneros != null)
                        {
                            // One entry per child node, turned into an array.
                            csCartaPorte.RegimenesAduaneros = GetCartaPorteRegimenesAduaneros31(ele_RegimenesAduaneros).ToArray();
                        }

                        XElement ele_Mercancias = ele_cartaPortee.Element(cartaporte31 + "Mercancias");
                        if (ele_Mercancias != null)
                        {
                            // Goods read by the 3.1 helper.
                            csCartaPorte.Mercancias = GetCartaPorteMercancias31(ele_Mercancias);
                        }

                        XElement ele_FiguraTransporte = ele_cartaPortee.Element(cartaporte31 + "FiguraTransporte");
                        if (ele_FiguraTransporte != null)
                        {
                            // The figures turned into an array; none gives an empty array.
                            csCartaPorte.FiguraTransporte = GetFiguraTransporte31(ele_FiguraTransporte).ToArray();
                        }
                    }
                }

                // Null when the complement is absent.
                return csCartaPorte;
            }
            catch (Exception ex)
            {
                // Prefix names the 3.1 reader.
                throw new Exception("GetCartaPorte31: " + ex.Message);
            }
        }

        /// <summary>
        /// 3.1 locations, mapped exactly as in 3.0 but into the CartaPorte31 types and from the 3.1
        /// namespace.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion> GetCartaPorteUbicacion31(XElement doc_Ubicaciones)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion> csUbicaciones = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion>();

                // Each child node gives one entry, in order.
                foreach (XNode item in doc_Ubicaciones.Nodes())
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion csUbicacion = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacion();
                    // Standalone copy with its namespaced names intact.
                    XElement doc_Ubicacion = XElement.Parse(item.ToString());

                    string tipoUbicacion = GetAttributeValueStr(doc_Ubicacion, "TipoUbicacion");

                    if (!string.IsNullOrWhiteSpace(tipoUbicacion))
                    {
                        // Destino for a case-insensitive match, otherwise Origen; a blank value
                        // leaves the default.
                        csUbicacion.TipoUbicacion = (tipoUbicacion.ToUpper() == CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Destino.ToString().ToUpper() ? CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Destino : CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Origen);
                    }
                    csUbicacion.IDUbicacion = GetAttributeValueStr(doc_Ubicacion, "IDUbicacion");
                    csUbicacion.RFCRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "RFCRemitenteDestinatario");
                    csUbicacion.NombreRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "NombreRemitenteDestinatario");
                    csUbicacion.NumRegIdTrib = GetAttributeValueStr(doc_Ubicacion, "NumRegIdTrib");
                    csUbicacion.ResidenciaFiscal = GetAttributeValueStr(doc_Ubicacion, "ResidenciaFiscal");
                    csUbicacion.NumEstacion = GetAttributeValueStr(doc_Ubicacion, "NumEstacion");
                    csUbicacion.NombreEstacion = GetAttributeValueStr(doc_Ubicacion, "NombreEstacion");

                    // Presence decides the Specified flag.
                    XAttribute att_NavegacionTrafico = doc_Ubicacion.Attribute("NavegacionTrafico");

                    if (att_NavegacionTrafico != null)
                    {
                        csUbicacion.NavegacionTrafico = ((att_NavegacionTrafico.Value.ToString().ToUpper() == CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionNavegacionTrafico.Altura.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionNavegacionTrafico.Altura : CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionNavegacionTrafico.Autotransporte);
                        csUbicacion.NavegacionTraficoSpecified = true;
                    }
                    else
                    {
                        csUbicacion.NavegacionTraficoSpecified = false;
                    }
                    // Date-time copied as text.
                    csUbicacion.FechaHoraSalidaLlegada = GetAttributeValueStr(doc_Ubicacion, "FechaHoraSalidaLlegada");
                    csUbicacion.TipoEstacion = GetAttributeValueStr(doc_Ubicacion, "TipoEstacion");
                    csUbicacion.DistanciaRecorrida = GetAttributeValueDecimal(doc_Ubicacion, "DistanciaRecorrida");
                    // Distance flag by the greater-than-zero rule.
                    csUbicacion.DistanciaRecorridaSpecified = (csUbicacion.DistanciaRecorrida > decimal.Zero) ? true : false;

                    XElement ele_Domicilio = doc_Ubicacion.Element(cartaporte31 + "Domicilio");

                    if (ele_Domicilio != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionDomicilio csUbicaDomicilio = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteUbicacionDomicilio();
                        csUbicaDomicilio.Calle = GetAttributeValueStr(ele_Domicilio, "Calle");
                        csUbicaDomicilio.NumeroExterior = GetAttributeValueStr(ele_Domicilio, "NumeroExterior");
                        csUbicaDomicilio.NumeroInterior = GetAttributeValueStr(ele_Domicilio, "NumeroInterior");
                        csUbicaDomicilio.Colonia = GetAttributeValueStr(ele_Domicilio, "Colonia");
                        csUbicaDomicilio.Localidad = GetAttributeValueStr(ele_Domicilio, "Localidad");
                        csUbicaDomicilio.Referencia = GetAttributeValueStr(ele_Domicilio, "Referencia");
                        csUbicaDomicilio.Municipio = GetAttributeValueStr(ele_Domicilio, "Municipio");
                        csUbicaDomicilio.Estado = GetAttributeValueStr(ele_Domicilio, "Estado");
                        csUbicaDomicilio.Pais = GetAttributeValueStr(ele_Domicilio, "Pais");
                        csUbicaDomicilio.CodigoPostal = GetAttributeValueStr(ele_Domicilio, "CodigoPostal");
                        csUbicacion.Domicilio = csUbicaDomicilio;
                    }

                    // Added even without a Domicilio.
                    csUbicaciones.Add(csUbicacion);
                }
                return csUbicaciones;
            }
            catch (Exception ex)
            {
                // Prefix names the 3.1 helper.
                throw new Exception("GetCartaPorteUbicacion31: " + ex.Message);
            }
        }

        /// <summary>
        /// One entry per child node of RegimenesAduaneros, each keeping only its RegimenAduanero
        /// attribute.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP> GetCartaPorteRegimenesAduaneros31(XElement doc_RegimenesAduaneros)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP> csRegimenesAduaneros = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP>();

                // The child's element name is not checked, so each child node contributes an
                // entry.
                foreach (XNode item in doc_RegimenesAduaneros.Nodes())
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP csRegimenAduanero = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteRegimenAduaneroCCP();
                    // Parse round trip of the child node, as in the location helpers.
                    XElement doc_RegimenAduanero = XElement.Parse(item.ToString());

                    // The regime key copied as text, empty when absent.
                    csRegimenAduanero.RegimenAduanero = GetAttributeValueStr(doc_RegimenAduanero, "RegimenAduanero");

                    // Document order is kept.
                    csRegimenesAduaneros.Add(csRegimenAduanero);
                }
                // No children gives an empty list.
                return csRegimenesAduaneros;
            }
            catch (Exception ex)
            {
                // Prefix names this helper.
                throw new Exception("GetCartaPorteRegimenesAduaneros31: " + ex.Message);
            }
        }

        /// <summary>
        /// Matches the 3.0 goods mapping field by field, built from the 3.1 entity types and the
        /// 3.1 namespace.
        /// </summary>
        private CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercancias GetCartaPorteMercancias31(XElement doc_Mercancias)
        {
            try
            {
                CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercancias csMercancias = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercancias();
                List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia> csMercs = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia>();
                // Gross total weight, with no flag assigned.
                csMercancias.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                csMercancias.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                csMercancias.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                csMercancias.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                csMercancias.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");
                // True only when the value upper-cases to "SÍ"; "Si", "No", blank or missing all
                // give false.
                if (GetAttributeValueStr(doc_Mercancias, "LogisticaInversaRecoleccionDevolucion").ToUpper() == "SÍ")//3.0 cambio el valor de sí, no
                {
                    csMercancias.LogisticaInversaRecoleccionDevolucion = true;
                }
                else
                {
                    csMercancias.LogisticaInversaRecoleccionDevolucion = false;
                }
                // Net total weight flag by the greater-than-zero rule.
                csMercancias.PesoNetoTotalSpecified = (csMercancias.PesoNetoTotal > decimal.Zero) ? true : false;

                XElement[] eles_Child = doc_Mercancias.Elements().ToArray();

                // Only 3.1-qualified Mercancia children, in document order.
                foreach (XElement item in Array.FindAll(eles_Child, x => x.Name == cartaporte31 + "Mercancia"))
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia csMerc = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia();

                    csMerc.BienesTransp = GetAttributeValueStr(item, "BienesTransp");
                    csMerc.ClaveSTCC = GetAttributeValueStr(item, "ClaveSTCC");
                    csMerc.Descripcion = GetAttributeValueStr(item, "Descripcion");
                    csMerc.Cantidad = GetAttributeValueDecimal(item, "Cantidad");
                    csMerc.ClaveUnidad = GetAttributeValueStr(item, "ClaveUnidad");
                    csMerc.Unidad = GetAttributeValueStr(item, "Unidad");
                    csMerc.Dimensiones = GetAttributeValueStr(item, "Dimensiones");

                    if (!string.IsNullOrWhiteSpace(GetAttributeValueStr(item, "MaterialPeligroso")))
                    {
                        // Non-blank value: Sí for a case-insensitive "Sí", otherwise No.
                        csMerc.MaterialPeligroso = ((GetAttributeValueStr(item, "MaterialPeligroso").ToUpper() == CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper()) ? CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí : CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.No);
                        csMerc.MaterialPeligrosoSpecified = (string.IsNullOrWhiteSpace(csMerc.MaterialPeligroso.ToString()) ? false : true);
                    }
                    csMerc.CveMaterialPeligroso = GetAttributeValueStr(item, "CveMaterialPeligroso");
                    csMerc.Embalaje = GetAttributeValueStr(item, "Embalaje");
                    csMerc.DescripEmbalaje = GetAttributeValueStr(item, "DescripEmbalaje");
                    csMerc.PesoEnKg = GetAttributeValueDecimal(item, "PesoEnKg");
                    csMerc.ValorMercancia = GetAttributeValueDecimal(item, "ValorMercancia");
                    csMerc.Moneda = GetAttributeValueStr(item, "Moneda");
                    csMerc.FraccionArancelaria = GetAttributeValueStr(item, "FraccionArancelaria");
                    // Foreign-trade UUID copied as text.
                    csMerc.UUIDComercioExt = GetAttributeValueStr(item, "UUIDComercioExt");

                    //3.0 atributos nuevos
                    csMerc.SectorCOFEPRIS = GetAttributeValueStr(item, "SectorCOFEPRIS");
                    // Regulatory attributes copied as strings, empty when absent.
                    csMerc.NombreIngredienteActivo = GetAttributeValueStr(item, "NombreIngredienteActivo");
                    csMerc.NomQuimico = GetAttributeValueStr(item, "NomQuimico");
                    csMerc.DenominacionGenericaProd = GetAttributeValueStr(item, "DenominacionGenericaProd");
                    csMerc.DenominacionDistintivaProd = GetAttributeValueStr(item, "DenominacionDistintivaProd");
                    csMerc.Fabricante = GetAttributeValueStr(item, "Fabricante");
                    csMerc.FechaCaducidad = GetAttributeValueStr(item, "FechaCaducidad");
                    csMerc.LoteMedicamento = GetAttributeValueStr(item, "LoteMedicamento");
                    csMerc.FormaFarmaceutica = GetAttributeValueStr(item, "FormaFarmaceutica");
                    csMerc.CondicionesEspTransp = GetAttributeValueStr(item, "CondicionesEspTransp");
                    // Sanitary registration or authorisation folio copied as text.
                    csMerc.RegistroSanitarioFolioAutorizacion = GetAttributeValueStr(item, "RegistroSanitarioFolioAutorizacion");
                    csMerc.PermisoImportacion = GetAttributeValueStr(item, "PermisoImportacion");
                    csMerc.FolioImpoVUCEM = GetAttributeValueStr(item, "FolioImpoVUCEM");
                    csMerc.NumCAS = GetAttributeValueStr(item, "NumCAS");
                    csMerc.RazonSocialEmpImp = GetAttributeValueStr(item, "RazonSocialEmpImp");
                    csMerc.NumRegSanPlagCOFEPRIS = GetAttributeValueStr(item, "NumRegSanPlagCOFEPRIS");
                    csMerc.DatosFabricante = GetAttributeValueStr(item, "DatosFabricante");
                    csMerc.DatosFormulador = GetAttributeValueStr(item, "DatosFormulador");
                    csMerc.DatosMaquilador = GetAttributeValueStr(item, "DatosMaquilador");
                    csMerc.UsoAutorizado = GetAttributeValueStr(item, "UsoAutorizado");
                    csMerc.TipoMateria = GetAttributeValueStr(item, "TipoMateria");
                    // Last regulatory attribute; none has a flag.
                    csMerc.DescripcionMateria = GetAttributeValueStr(item, "DescripcionMateria");

                    //3.0 DocumentacionAduanera
                    XElement[] eles_Mercancia = item.Elements().ToArray();

                    // Each DocumentacionAduanera child gives one entry.
                    XElement[] eles_DocumentacionAduanera = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte31 + "DocumentacionAduanera");

                    if (eles_DocumentacionAduanera.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera> csDocumentacionAduanera = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera>();

                        foreach (XElement item_DocumentacionAduanera in eles_DocumentacionAduanera)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera csDocumentacionAduanera2 = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera();

                            // The document type is kept as text.
                            csDocumentacionAduanera2.TipoDocumento = GetAttributeValueStr(item_DocumentacionAduanera, "TipoDocumento");
                            csDocumentacionAduanera2.NumPedimento = GetAttributeValueStr(item_DocumentacionAduanera, "NumPedimento");
                            csDocumentacionAduanera2.IdentDocAduanero = GetAttributeValueStr(item_DocumentacionAduanera, "IdentDocAduanero");
                            csDocumentacionAduanera2.RFCImpo = GetAttributeValueStr(item_DocumentacionAduanera, "RFCImpo");

                            csDocumentacionAduanera.Add(csDocumentacionAduanera2);
                        }

                        // Left null for items without customs documents.
                        csMerc.DocumentacionAduanera = csDocumentacionAduanera.ToArray();
                    }
                    //3.0 DocumentacionAduanera


                    XElement[] eles_GuiasIdentificacion = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte31 + "GuiasIdentificacion");

                    // Guides are mapped only when present.
                    if (eles_GuiasIdentificacion.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion> csGuiasIdentificacion = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion>();

                        foreach (XElement item_GuiIden in eles_GuiasIdentificacion)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion csGuiaIdentif = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion();

                            csGuiaIdentif.NumeroGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "NumeroGuiaIdentificacion");
                            csGuiaIdentif.DescripGuiaIdentificacion = GetAttributeValueStr(item_GuiIden, "DescripGuiaIdentificacion");
                            csGuiaIdentif.PesoGuiaIdentificacion = GetAttributeValueDecimal(item_GuiIden, "PesoGuiaIdentificacion");

                            csGuiasIdentificacion.Add(csGuiaIdentif);
                        }

                        csMerc.GuiasIdentificacion = csGuiasIdentificacion.ToArray();
                    }

                    // Route quantities come from the per-item snapshot.
                    XElement[] eles_CantidadTransporta = Array.FindAll(eles_Mercancia, x => x.Name == cartaporte31 + "CantidadTransporta");

                    if (eles_CantidadTransporta.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta> csCantTransps = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta>();

                        foreach (XElement item_CantTransp in eles_CantidadTransporta)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta csCantTransp = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta();

                            // Quantity as decimal, 0 when absent.
                            csCantTransp.Cantidad = GetAttributeValueDecimal(item_CantTransp, "Cantidad");
                            csCantTransp.IDOrigen = GetAttributeValueStr(item_CantTransp, "IDOrigen");
                            csCantTransp.IDDestino = GetAttributeValueStr(item_CantTransp, "IDDestino");
                            csCantTransp.CvesTransporte = GetAttributeValueStr(item_CantTransp, "CvesTransporte");

                            csCantTransps.Add(csCantTransp);
                        }

                        csMerc.CantidadTransporta = csCantTransps.ToArray();
                    }

                    // First DetalleMercancia only.
                    XElement ele_DetalleMercancia = item.Element(cartaporte31 + "DetalleMercancia");

                    if (ele_DetalleMercancia != null)
                    {
                        CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDetalleMercancia csDetalle = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDetalleMercancia();

                        csDetalle.UnidadPesoMerc = GetAttributeValueStr(ele_DetalleMercancia, "UnidadPesoMerc");
                        csDetalle.PesoBruto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoBruto");
                        csDetalle.PesoNeto = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoNeto");
                        csDetalle.PesoTara = GetAttributeValueDecimal(ele_DetalleMercancia, "PesoTara");
                        // The piece count is read as an integer; non-integers give 0.
                        csDetalle.NumPiezas = GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas");
                        csDetalle.NumPiezasSpecified = (GetAttributeValueInt(ele_DetalleMercancia, "NumPiezas") > 0) ? true : false;
                        csMerc.DetalleMercancia = csDetalle;
                    }

                    csMercs.Add(csMerc);
                }
                // Empty array when no Mercancia children exist.
                csMercancias.Mercancia = csMercs.ToArray();

                // The road block requires exactly one Autotransporte child.
                XElement[] ele_Autotranspotes = Array.FindAll(eles_Child, x => x.Name == cartaporte31 + "Autotransporte");

                if (ele_Autotranspotes.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporte csAutotransp = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporte();
                    csAutotransp.PermSCT = GetAttributeValueStr(ele_Autotranspotes[0], "PermSCT");
                    csAutotransp.NumPermisoSCT = GetAttributeValueStr(ele_Autotranspotes[0], "NumPermisoSCT");

                    // Vehicle identification is optional.
                    XElement ele_IdVehicular = ele_Autotranspotes[0].Element(cartaporte31 + "IdentificacionVehicular");

                    if (ele_IdVehicular != null)
                    {
                        csAutotransp.IdentificacionVehicular = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteIdentificacionVehicular();
                        csAutotransp.IdentificacionVehicular.ConfigVehicular = GetAttributeValueStr(ele_IdVehicular, "ConfigVehicular");
                        csAutotransp.IdentificacionVehicular.PlacaVM = GetAttributeValueStr(ele_IdVehicular, "PlacaVM");
                        csAutotransp.IdentificacionVehicular.AnioModeloVM = GetAttributeValueInt(ele_IdVehicular, "AnioModeloVM");
                        // Vehicle gross weight as decimal, 0 when absent.
                        csAutotransp.IdentificacionVehicular.PesoBrutoVehicular = GetAttributeValueDecimal(ele_IdVehicular, "PesoBrutoVehicular");
                    }

                    // First Seguros only.
                    XElement ele_Seguros = ele_Autotranspotes[0].Element(cartaporte31 + "Seguros");

                    if (ele_Seguros != null)
                    {
                        csAutotransp.Seguros = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteSeguros();
                        csAutotransp.Seguros.AseguraRespCivil = GetAttributeValueStr(ele_Seguros, "AseguraRespCivil");
                        csAutotransp.Seguros.PolizaRespCivil = GetAttributeValueStr(ele_Seguros, "PolizaRespCivil");
                        csAutotransp.Seguros.AseguraMedAmbiente = GetAttributeValueStr(ele_Seguros, "AseguraMedAmbiente");
                        csAutotransp.Seguros.PolizaMedAmbiente = GetAttributeValueStr(ele_Seguros, "PolizaMedAmbiente");
                        csAutotransp.Seguros.AseguraCarga = GetAttributeValueStr(ele_Seguros, "AseguraCarga");
                        csAutotransp.Seguros.PolizaCarga = GetAttributeValueStr(ele_Seguros, "PolizaCarga");
                        csAutotransp.Seguros.PrimaSeguro = GetAttributeValueDecimal(ele_Seguros, "PrimaSeguro");
                    }

                    // Trailers from every Remolques container are flattened into one list.
                    XElement[] eles_Remolques = ele_Autotranspotes[0].Elements(cartaporte31 + "Remolques").Elements(cartaporte31 + "Remolque").ToArray();

                    // Left null when no trailers exist.
                    if (eles_Remolques.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque> csRemolques = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque>();
                        foreach (XElement item in eles_Remolques)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque csRemolque = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque();
                            csRemolque.SubTipoRem = GetAttributeValueStr(item, "SubTipoRem");
                            csRemolque.Placa = GetAttributeValueStr(item, "Placa");
                            csRemolques.Add(csRemolque);
                        }
                        csAutotransp.Remolques = csRemolques.ToArray();
                    }

                    csMercancias.Autotransporte = csAutotransp;
                }

                // Air block only for exactly one occurrence.
                XElement[] ele_TransporteAereos = Array.FindAll(eles_Child, x => x.Name == cartaporte31 + "TransporteAereo");

                if (ele_TransporteAereos.Length == 1)
                {
                    csMercancias.TransporteAereo = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteAereo();
                    csMercancias.TransporteAereo.PermSCT = GetAttributeValueStr(ele_TransporteAereos[0], "PermSCT");
                    csMercancias.TransporteAereo.NumPermisoSCT = GetAttributeValueStr(ele_TransporteAereos[0], "NumPermisoSCT");
                    csMercancias.TransporteAereo.MatriculaAeronave = GetAttributeValueStr(ele_TransporteAereos[0], "MatriculaAeronave");
                    csMercancias.TransporteAereo.NombreAseg = GetAttributeValueStr(ele_TransporteAereos[0], "NombreAseg");
                    csMercancias.TransporteAereo.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteAereos[0], "NumPolizaSeguro");
                    csMercancias.TransporteAereo.NumeroGuia = GetAttributeValueStr(ele_TransporteAereos[0], "NumeroGuia");
                    csMercancias.TransporteAereo.LugarContrato = GetAttributeValueStr(ele_TransporteAereos[0], "LugarContrato");
                    csMercancias.TransporteAereo.CodigoTransportista = GetAttributeValueStr(ele_TransporteAereos[0], "CodigoTransportista");
                    csMercancias.TransporteAereo.RFCEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "RFCEmbarcador");
                    csMercancias.TransporteAereo.NumRegIdTribEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "NumRegIdTribEmbarc");
                    csMercancias.TransporteAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(ele_TransporteAereos[0], "ResidenciaFiscalEmbarc");
                    csMercancias.TransporteAereo.NombreEmbarcador = GetAttributeValueStr(ele_TransporteAereos[0], "NombreEmbarcador");
                }

                // Rail block only for exactly one occurrence.
                XElement[] ele_TransporteFerr = Array.FindAll(eles_Child, x => x.Name == cartaporte31 + "TransporteFerroviario");

                if (ele_TransporteFerr.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviario csFerrov = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviario();
                    csFerrov.TipoDeServicio = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeServicio");
                    // Traffic type copied as text.
                    csFerrov.TipoDeTrafico = GetAttributeValueStr(ele_TransporteFerr[0], "TipoDeTrafico");
                    csFerrov.NombreAseg = GetAttributeValueStr(ele_TransporteFerr[0], "NombreAseg");
                    csFerrov.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteFerr[0], "NumPolizaSeguro");

                    XElement[] eles_FerrovAux = ele_TransporteFerr[0].Elements().ToArray();

                    XElement[] eles_CarrosFerrov = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte31 + "Carro");

                    if (eles_CarrosFerrov.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro> csCarrosFerrov = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro>();

                        foreach (XElement itemCarros in eles_CarrosFerrov)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro csCarroFerr = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro();
                            csCarroFerr.TipoCarro = GetAttributeValueStr(itemCarros, "TipoCarro");
                            csCarroFerr.MatriculaCarro = GetAttributeValueStr(itemCarros, "MatriculaCarro");
                            csCarroFerr.GuiaCarro = GetAttributeValueStr(itemCarros, "GuiaCarro");
                            // Net tons as decimal.
                            csCarroFerr.ToneladasNetasCarro = GetAttributeValueDecimal(itemCarros, "ToneladasNetasCarro");

                            XElement[] eles_CarroAux = itemCarros.Elements().ToArray();

                            // Containers looked up under each car.
                            XElement[] eles_Contenedores = Array.FindAll(eles_CarroAux, x => x.Name == cartaporte31 + "Contenedor");

                            if (eles_Contenedores.Length > 0)
                            {
                                List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor> csContenedors = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();
                                foreach (XElement itemContenedor in eles_Contenedores)
                                {
                                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor csContenedor = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor();
                                    csContenedor.TipoContenedor = GetAttributeValueStr(itemContenedor, "TipoContenedor");
                                    csContenedor.PesoContenedorVacio = GetAttributeValueDecimal(itemContenedor, "PesoContenedorVacio");
                                    csContenedor.PesoNetoMercancia = GetAttributeValueDecimal(itemContenedor, "PesoNetoMercancia");
                                    csContenedors.Add(csContenedor);
                                }

                                csCarroFerr.Contenedor = csContenedors.ToArray();
                            }

                            csCarrosFerrov.Add(csCarroFerr);
                        }

                        csFerrov.Carro = csCarrosFerrov.ToArray();

                    }

                    // Trackage rights from the rail block's snapshot.
                    XElement[] eles_DerechosDePaso = Array.FindAll(eles_FerrovAux, x => x.Name == cartaporte31 + "DerechosDePaso");

                    if (eles_DerechosDePaso.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> csDerechosDePaso = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        foreach (XElement item in eles_DerechosDePaso)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso csDerechoDePaso = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();

                            csDerechoDePaso.TipoDerechoDePaso = GetAttributeValueStr(item, "TipoDerechoDePaso");
                            csDerechoDePaso.KilometrajePagado = GetAttributeValueDecimal(item, "KilometrajePagado");

                            csDerechosDePaso.Add(csDerechoDePaso);
                        }

                        csFerrov.DerechosDePaso = csDerechosDePaso.ToArray();
                    }

                    csMercancias.TransporteFerroviario = csFerrov;
                }

                // Maritime block only for exactly one occurrence.
                XElement[] ele_TransporteMaritimos = Array.FindAll(eles_Child, x => x.Name == cartaporte31 + "TransporteMaritimo");

                if (ele_TransporteMaritimos.Length == 1)
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimo csMaritim = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimo();
                    csMaritim.PermSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermSCT");
                    csMaritim.NumPermisoSCT = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPermisoSCT");
                    csMaritim.NombreAseg = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAseg");
                    csMaritim.NumPolizaSeguro = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumPolizaSeguro");
                    csMaritim.TipoEmbarcacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoEmbarcacion");
                    csMaritim.Matricula = GetAttributeValueStr(ele_TransporteMaritimos[0], "Matricula");
                    csMaritim.NumeroOMI = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumeroOMI");
                    // Year through the integer helper.
                    csMaritim.AnioEmbarcacion = GetAttributeValueInt(ele_TransporteMaritimos[0], "AnioEmbarcacion");
                    csMaritim.NombreEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreEmbarc");
                    csMaritim.NacionalidadEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NacionalidadEmbarc");
                    csMaritim.UnidadesDeArqBruto = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "UnidadesDeArqBruto");
                    csMaritim.TipoCarga = GetAttributeValueStr(ele_TransporteMaritimos[0], "TipoCarga");
                    csMaritim.Eslora = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Eslora");
                    csMaritim.Manga = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Manga");
                    csMaritim.Calado = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Calado");
                    csMaritim.LineaNaviera = GetAttributeValueStr(ele_TransporteMaritimos[0], "LineaNaviera");
                    csMaritim.NombreAgenteNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NombreAgenteNaviero");
                    csMaritim.NumAutorizacionNaviero = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumAutorizacionNaviero");
                    csMaritim.NumViaje = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumViaje");
                    csMaritim.NumConocEmbarc = GetAttributeValueStr(ele_TransporteMaritimos[0], "NumConocEmbarc");
                    // Puntal as decimal with the zero default, no flag.
                    csMaritim.Puntal = GetAttributeValueDecimal(ele_TransporteMaritimos[0], "Puntal");
                    csMaritim.PermisoTempNavegacion = GetAttributeValueStr(ele_TransporteMaritimos[0], "PermisoTempNavegacion");
                    csMaritim.AnioEmbarcacionSpecified = (string.IsNullOrWhiteSpace(csMaritim.AnioEmbarcacion.ToString()) ? false : true);
                    // Calado, Eslora and Manga flags each true only for positive values.
                    csMaritim.CaladoSpecified = (csMaritim.Calado > decimal.Zero) ? true : false;
                    csMaritim.EsloraSpecified = (csMaritim.Eslora > decimal.Zero) ? true : false;
                    csMaritim.MangaSpecified = (csMaritim.Manga > decimal.Zero) ? true : false;

                    XElement[] eles_MaritimAu = ele_TransporteMaritimos[0].Elements().ToArray();

                    // Direct Contenedor children of the maritime block.
                    XElement[] eles_ContenedMaritim = Array.FindAll(eles_MaritimAu, x => x.Name == cartaporte31 + "Contenedor");

                    if (eles_ContenedMaritim.Length > 0)
                    {
                        List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor> csContenedMarits = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor>();

                        foreach (XElement item in eles_ContenedMaritim)
                        {
                            CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor csContenedorMaritim = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor();
                            csContenedorMaritim.MatriculaContenedor = GetAttributeValueStr(item, "MatriculaContenedor");
                            csContenedorMaritim.TipoContenedor = GetAttributeValueStr(item, "TipoContenedor");
                            csContenedorMaritim.NumPrecinto = GetAttributeValueStr(item, "NumPrecinto");
                            csContenedMarits.Add(csContenedorMaritim);
                        }
                        csMaritim.Contenedor = csContenedMarits.ToArray();
                    }

                    csMercancias.TransporteMaritimo = csMaritim;
                }

                // Missing modes stay null.
                return csMercancias;

            }
            catch (Exception ex)
            {
                // Prefix names the 3.1 helper.
                throw new Exception("GetCartaPorteMercancias31: " + ex.Message);
            }
        }

        /// <summary>
        /// The 3.1 figure list, built exactly as in 3.0 but in the 3.1 namespace.
        /// </summary>
        private List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura> GetFiguraTransporte31(XElement doc_FiguraTransporte)
        {
            try
            {
                List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura> listFigurasTrans = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura>();

                // Non-TiposFigura children are ignored.
                foreach (XElement elem_tipofiguras in Array.FindAll(doc_FiguraTransporte.Elements().ToArray(), x => x.Name == cartaporte31 + "TiposFigura"))
                {
                    CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura csTiposFigura = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura();

                    List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte> listpartestrasn = new List<CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte>();

                    csTiposFigura.TipoFigura = GetAttributeValueStr(elem_tipofiguras, "TipoFigura");
                    csTiposFigura.RFCFigura = GetAttributeValueStr(elem_tipofiguras, "RFCFigura");
                    csTiposFigura.NumLicencia = GetAttributeValueStr(elem_tipofiguras, "NumLicencia");
                    csTiposFigura.NombreFigura = GetAttributeValueStr(elem_tipofiguras, "NombreFigura");
                    csTiposFigura.NumRegIdTribFigura = GetAttributeValueStr(elem_tipofiguras, "NumRegIdTribFigura");
                    csTiposFigura.ResidenciaFiscalFigura = GetAttributeValueStr(elem_tipofiguras, "ResidenciaFiscalFigura");

                    XElement[] eles_childs = elem_tipofiguras.Elements().ToArray();

                    // Only the first Domicilio is mapped.
                    XElement[] eles_Domicilio = Array.FindAll(eles_childs, x => x.Name == cartaporte31 + "Domicilio");
                    if (eles_Domicilio.Length > 0)
                    {
                        csTiposFigura.Domicilio = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraDomicilio();
                        csTiposFigura.Domicilio.Calle = GetAttributeValueStr(eles_Domicilio[0], "Calle");
                        csTiposFigura.Domicilio.NumeroExterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroExterior");
                        csTiposFigura.Domicilio.NumeroInterior = GetAttributeValueStr(eles_Domicilio[0], "NumeroInterior");
                        csTiposFigura.Domicilio.Colonia = GetAttributeValueStr(eles_Domicilio[0], "Colonia");
                        csTiposFigura.Domicilio.Localidad = GetAttributeValueStr(eles_Domicilio[0], "Localidad");
                        csTiposFigura.Domicilio.Referencia = GetAttributeValueStr(eles_Domicilio[0], "Referencia");
                        csTiposFigura.Domicilio.Municipio = GetAttributeValueStr(eles_Domicilio[0], "Municipio");
                        csTiposFigura.Domicilio.Estado = GetAttributeValueStr(eles_Domicilio[0], "Estado");
                        csTiposFigura.Domicilio.Pais = GetAttributeValueStr(eles_Domicilio[0], "Pais");
                        csTiposFigura.Domicilio.CodigoPostal = GetAttributeValueStr(eles_Domicilio[0], "CodigoPostal");
                    }

                    // Each PartesTransporte child gives one entry.
                    XElement[] eles_PartesTransporte = Array.FindAll(eles_childs, x => x.Name == cartaporte31 + "PartesTransporte");

                    foreach (var item in eles_PartesTransporte)
                    {
                        CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte csparteTrasn = new CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte();
                        csparteTrasn.ParteTransporte = GetAttributeValueStr(item, "ParteTransporte");

                        listpartestrasn.Add(csparteTrasn);
                    }

                    // Always assigned, so no parts gives an empty array.
                    csTiposFigura.PartesTransporte = listpartestrasn.ToArray();

                    listFigurasTrans.Add(csTiposFigura);
                }

                // No figures gives an empty list.
                return listFigurasTrans;

            }
            catch (Exception ex)
            {
                // Prefix names the 3.1 helper.
                throw new Exception("GetFiguraTransporte31: " + ex.Message);
            }
        }

        #endregion


        #region Extras

        /// <summary>
        /// Central lookup used by every mapping. Returns the attribute's text, or an empty string
        /// when the element is null, the name is blank or the attribute is absent. The name is
        /// unqualified, so it matches attributes written without a namespace prefix.
        /// </summary>
        private string GetAttributeValueStr(XElement element, string attributeName)
        {
            // Guards both inputs so that callers can pass a possibly missing element without
            // checking it first.
            if (element != null && !string.IsNullOrWhiteSpace(attributeName))
            {
                // Unqualified XName lookup; a namespaced attribute with the same local name would
                // not match.
                XAttribute att = element.Attribute(attributeName);
                if (att != null)
                {
                    // A present attribute with an empty value also returns an empty string, so
                    // callers cannot tell it apart from absence.
                    return att.Value;
                }
            }
            // Returns an empty string instead of null, so callers can call ToUpper on the result
            // without a null check.
            return "";
        }

        /// <summary>
        /// Returns 0 for blank, missing, unparsable or out-of-range text. Parsing uses
        /// Convert.ToDecimal, which follows the current thread culture; "1500.75" gives 1500.75
        /// where the decimal separator is a dot, and "abc" gives 0.
        /// </summary>
        private decimal GetAttributeValueDecimal(XElement element, string attributeName)
        {
            // Reuses the string lookup, so a null element also ends as zero.
            string value = GetAttributeValueStr(element, attributeName);
            try
            {
                // Skips the conversion for blank text, so "   " gives 0 without throwing.
                if (!string.IsNullOrWhiteSpace(value))
                {
                    // Format and overflow errors from this call are caught below.
                    return Convert.ToDecimal(value);
                }

                return decimal.Zero;
            }
            catch
            {
                // Catches every exception from the conversion, so format and overflow errors both
                // read as zero.
                return decimal.Zero;
            }
        }

        /// <summary>
        /// Integer counterpart of the decimal helper: "12" gives 12, while "12.0", "12a" and values
        /// beyond the int range throw inside Convert.ToInt32 and become 0.
        /// </summary>
        private int GetAttributeValueInt(XElement element, string attributeName)
        {
            string value = GetAttributeValueStr(element, attributeName);
            try
            {
                // Blank text short-circuits to zero.
                if (!string.IsNullOrWhiteSpace(value))
                {
                    // Uses the current culture, like the decimal helper.
                    return Convert.ToInt32(value);
                }

                return 0;
            }
            catch
            {
                // Any conversion failure becomes 0, the same value as an absent attribute.
                return 0;
            }
        }

        /// <summary>
        /// Obtener la version del complemento Carta Porte.
        /// </summary>
        /// <param name="xml"></param>
        /// <returns></returns>
        public string GetVersion(string xml)
        {
            // Parses the whole document only to find the namespace of the CartaPorte element; it
            // reads no attributes, not even Version.
            XElement doc_FiscXml;

            try
            {
                doc_FiscXml = XElement.Parse(xml);
            }
            catch (Exception ex)
            {
                // Parse errors carry the full exception text in the message.
                throw new Exception("No fue posible obtener el elemento. Verificar el XML: " + ex);
            }

            // Looks for Complemento as a direct child of the root, in the cfdi 3 namespace first.
            XElement ele_Complemento = doc_FiscXml.Element(cfdi + "Complemento");

            if (ele_Complemento == null)//CFDI40
            {
                ele_Complemento = doc_FiscXml.Element(cfdi4 + "Complemento");
            }

            if (ele_Complemento != null)
            {
                // Namespaces are tried from oldest to newest and the first hit wins, so a
                // Complemento holding both a 1.0 and a 3.1 CartaPorte is reported as 1.0.
                XElement ele_cartaPortee = ele_Complemento.Element(cartaporte + "CartaPorte");
                if (ele_cartaPortee != null)
                {
                    return "1.0";
                }

                // Reached only when no 1.0 CartaPorte exists.
                ele_cartaPortee = ele_Complemento.Element(cartaporte20 + "CartaPorte");
                if (ele_cartaPortee != null)
                {
                    return "2.0";
                }

                // Reached only when neither 1.0 nor 2.0 matched.
                ele_cartaPortee = ele_Complemento.Element(cartaporte30 + "CartaPorte");
                if (ele_cartaPortee != null)
                {
                    return "3.0";
                }

                // Checked last; 3.1 is reported only when no older namespace matched.
                ele_cartaPortee = ele_Complemento.Element(cartaporte31 + "CartaPorte");
                if (ele_cartaPortee != null)
                {
                    return "3.1";
                }
            }

            // An empty string signals no recognised complement, including a missing Complemento;
            // GetCartaPorte turns that into a null result.
            return "";
        }
        #endregion
    }
}
