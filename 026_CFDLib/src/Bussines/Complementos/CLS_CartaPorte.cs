/*
 * Reads the Carta Porte complement from a CFDI XML string into typed objects for either schema
 * generation 1.0 or 2.0. GetCartaPorte first calls GetVersion to detect which complement namespace
 * is present under the root's Complemento element, then dispatches to GetCartaPorte10 or
 * GetCartaPorte20. Each of those parses the string again and walks locations, goods and
 * transport-party sections through private readers. All attribute access goes through three
 * helpers that turn missing or unparsable values into "" or 0. The only shared state is four
 * namespace fields, and each reader rethrows failures as a plain Exception with a method-name
 * prefix.
 */
using CFDLib.Entities.Complementos;
using CP10 = CFDLib.Entities.Complementos.CartaPorte;
using CP20 = CFDLib.Entities.Complementos.CartaPorte20;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Xml.XPath;

namespace CFDLib.Bussines.Complementos
{
    /// <summary>
    /// Holds no per-call state: the four namespace fields are assigned once at construction and
    /// only read afterwards. One instance can therefore be reused for any number of documents, one
    /// after another, without any reset between calls.
    /// </summary>
    public class CLS_CartaPorte
    {
        #region Namespaces
        /// <summary>
        /// Namespace of the CFDI 3 root elements. Every reader looks for Complemento under this
        /// namespace first and falls back to the CFDI 4 namespace below, so both invoice
        /// generations are accepted.
        /// </summary>
        private XNamespace cfdi = "http://www.sat.gob.mx/cfd/3";
        private XNamespace cfdi4 = "http://www.sat.gob.mx/cfd/4";
        /// <summary>
        /// These two namespaces decide which reader applies. GetVersion tests them in this order,
        /// and each reader only matches elements qualified by its own namespace. A 2.0 element is
        /// invisible to the 1.0 reader, and the reverse.
        /// </summary>
        private XNamespace cartaporte = "http://www.sat.gob.mx/CartaPorte";
        private XNamespace cartaporte20 = "http://www.sat.gob.mx/CartaPorte20";
        #endregion

        #region GetCartaPorte
        /// <summary>
        /// Obtiene la información del complemento Carta Porte
        /// </summary>
        /// <param name="xml">Parámetro que contiene el xml en formato string</param>
        /// <returns>Retorna la información de la Carta Porte</returns>
        public CLS_CartaPorte_Info GetCartaPorte(string xml)
        {
            // Any exception from version detection or from either reader is caught here and
            // rethrown with a "GetCartaPorte: " prefix. Only the message text carries over to the
            // new exception.
            try
            {
                CLS_CartaPorte_Info cls_CartaPorte_Info = new CLS_CartaPorte_Info();
                // GetVersion parses the string once, and the chosen reader parses it again. An XML
                // string is therefore parsed at least twice on a successful call, and a malformed
                // string fails during version detection before either reader runs.
                cls_CartaPorte_Info.Version = this.GetVersion(xml);

                // GetVersion only ever returns "1.0", "2.0" or "". With "", neither case runs, so
                // both CartaPorte10 and CartaPorte20 stay unset on the info object.
                switch (cls_CartaPorte_Info.Version)
                {
                    case "1.0":
                        cls_CartaPorte_Info.CartaPorte10 = GetCartaPorte10(xml);
                        break;
                    case "2.0":
                        cls_CartaPorte_Info.CartaPorte20 = GetCartaPorte20(xml);
                        break;
                }

                // An empty Version means no Carta Porte element was found in either namespace, so
                // the caller gets null instead of an empty info object. When non-null, exactly one
                // of CartaPorte10 or CartaPorte20 was filled by the switch above.
                if (!string.IsNullOrWhiteSpace(cls_CartaPorte_Info.Version))
                    return cls_CartaPorte_Info;

                return null;
            }
            catch (Exception ex)
            {
                // Because the readers wrap their own failures, prefixes pile up. For example, a
                // failure inside GetCartaPorteMercancias reaches the caller as "GetCartaPorte:
                // GetCartaPorte: GetCartaPorteMercancias: " followed by the original message.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorte10
        /// <summary>
        /// Obtiene la información del complemento Carta Porte 1.0
        /// </summary>
        /// <param name="xml">Parámetro que contiene el xml en formato string</param>
        /// <returns>Retorna la información de la Carta Porte</returns>
        public CP10.CartaPorte GetCartaPorte10(string xml)
        {
            try
            {
                // Stays null unless both a Complemento element and a 1.0 CartaPorte element are
                // found. Callers of this public method must therefore handle null even for
                // well-formed XML.
                CP10.CartaPorte cartaPorte = null;

                XElement xmlDoc;
                try
                {
                    // XElement.Parse throws on malformed or empty input. Below, that error is
                    // rethrown with the whole exception text, including type and stack, appended
                    // to the message.
                    xmlDoc = XElement.Parse(xml);
                }
                catch (Exception ex)
                {
                    throw new Exception("No fue posible obtener el elemento. Verificar el XML: " + ex);
                }

                // Only direct children of the root are searched, and the CFDI 3 namespace wins.
                // The CFDI 4 lookup on the next line runs only when no CFDI 3 Complemento exists.
                XElement doc_Complemento = xmlDoc.Element(this.cfdi + "Complemento");

                if (doc_Complemento == null)
                    doc_Complemento = xmlDoc.Element(this.cfdi4 + "Complemento");

                if (doc_Complemento != null)
                {
                    // Element returns the first matching child only. If a Complemento held several
                    // 1.0 CartaPorte elements, only the first would be read.
                    XElement doc_CartaPorte = doc_Complemento.Element(this.cartaporte + "CartaPorte");

                    if (doc_CartaPorte != null)
                    {
                        cartaPorte = new CP10.CartaPorte();

                        // An absent Version attribute yields "" rather than null. The next step
                        // maps TranspInternac only when it is non-blank: a value equal to the Sí
                        // member's name, compared after ToUpper, becomes enum value 0, and any
                        // other non-blank text becomes enum value 1.
                        cartaPorte.Version = GetAttributeValueStr(doc_CartaPorte, "Version");

                        //Opcional
                        if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(doc_CartaPorte, "TranspInternac")))
                            cartaPorte.TranspInternac = (CP10.CartaPorteTranspInternac)(GetAttributeValueStr(doc_CartaPorte, "TranspInternac").ToUpper() == CP10.CartaPorteTranspInternac.Sí.ToString().ToUpper() ? 0 : 1);

                        //Opcional
                        if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(doc_CartaPorte, "EntradaSalidaMerc")))
                        {
                            // Same two-way mapping as TranspInternac. Text matching the Entrada
                            // member's name case-insensitively gives 0; anything else non-blank,
                            // including misspellings, gives 1.
                            cartaPorte.EntradaSalidaMerc = (CP10.CartaPorteEntradaSalidaMerc)(GetAttributeValueStr(doc_CartaPorte, "EntradaSalidaMerc").ToUpper() == CP10.CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper() ? 0 : 1);
                            // An enum's ToString always yields a non-blank name or number. The
                            // flag is therefore true whenever the attribute was present, and stays
                            // at its default when the attribute is absent or blank.
                            cartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(cartaPorte.EntradaSalidaMerc.ToString()) ? false : true; ;
                        }

                        //Opcional
                        cartaPorte.ViaEntradaSalida = GetAttributeValueStr(doc_CartaPorte, "ViaEntradaSalida");
                        // Missing, blank or non-numeric text all come back as 0 from the helper,
                        // so these cases cannot be told apart after this point.
                        cartaPorte.TotalDistRec = GetAttributeValueDecimal(doc_CartaPorte, "TotalDistRec");
                        // The Specified flag follows the value, not the attribute. An explicit
                        // TotalDistRec="0" is treated the same as an absent attribute, for example
                        // 0 becomes false and 12.5 becomes true.
                        cartaPorte.TotalDistRecSpecified = cartaPorte.TotalDistRec > 0 ? true : false;

                        // Each of the three sections is optional. A missing Ubicaciones,
                        // Mercancias or FiguraTransporte leaves the matching property at its
                        // default rather than an empty object.
                        XElement doc_Ubicaciones = doc_CartaPorte.Element(this.cartaporte + "Ubicaciones");
                        if (doc_Ubicaciones != null)
                        {
                            // The reader returns a List, and ToArray converts it to the array
                            // shape that the 1.0 entity exposes.
                            cartaPorte.Ubicaciones = GetCartaPorteUbicacion(doc_Ubicaciones).ToArray();
                        }

                        XElement doc_Mercancias = doc_CartaPorte.Element(this.cartaporte + "Mercancias");
                        if (doc_Mercancias != null)
                        {
                            cartaPorte.Mercancias = GetCartaPorteMercancias(doc_Mercancias);
                        }

                        // Only the first FiguraTransporte child is read. GetFiguraTransporte then
                        // collects its Operadores, Propietario, Arrendatario and Notificado
                        // children.
                        XElement doc_FiguraTransporte = doc_CartaPorte.Element(this.cartaporte + "FiguraTransporte");
                        if (doc_FiguraTransporte != null)
                        {
                            cartaPorte.FiguraTransporte = GetFiguraTransporte(doc_FiguraTransporte);
                        }
                    }
                }

                // Null here means that no Complemento element or no 1.0 CartaPorte element was
                // found. Otherwise the object is returned with whichever sections were present.
                return cartaPorte;
            }
            catch (Exception ex)
            {
                // The prefix is the same one GetCartaPorte adds, so a failure reached through
                // GetCartaPorte shows "GetCartaPorte: " twice.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorteUbicacion
        /// <summary>
        /// Obtiene las ubicaciones del complemento Carta Porte 1.0
        /// </summary>
        /// <param name="doc_Ubicaciones">Parámetro que contiene el nodo Ubicaciones</param>
        /// <returns>Retorna la lista de ubicaciones</returns>
        private List<CP10.CartaPorteUbicacion> GetCartaPorteUbicacion(XElement doc_Ubicaciones)
        {
            try
            {
                // Entries keep document order, so the first Ubicacion child becomes element 0 of
                // the returned list.
                List<CP10.CartaPorteUbicacion> ubicaciones = new List<CP10.CartaPorteUbicacion>();
                // Nodes() yields every child node kind, not only elements. Each node is turned
                // into one entry through the parse below.
                foreach (XNode xUbic in doc_Ubicaciones.Nodes())
                {
                    CP10.CartaPorteUbicacion ubicacion = new CP10.CartaPorteUbicacion();

                    // Parsing the node's markup produces a separate standalone element. LINQ to
                    // XML writes the needed namespace declarations into that markup, so the
                    // cartaporte-qualified lookups below still match.
                    var _xubic = XElement.Parse(xUbic.ToString());
                    ubicacion.TipoEstacion = this.GetAttributeValueStr(_xubic, "TipoEstacion");
                    // DistanciaRecorridaSpecified uses the same positive-value rule as
                    // TotalDistRec: a distance of 0, or one that is missing or unparsable, is
                    // reported as not specified.
                    ubicacion.DistanciaRecorrida = this.GetAttributeValueDecimal(_xubic, "DistanciaRecorrida");
                    ubicacion.DistanciaRecorridaSpecified = ubicacion.DistanciaRecorrida > 0 ? true : false;

                    // Origen, Destino and Domicilio are looked up independently. A location may
                    // have any combination of them, and each absent one leaves its property unset.
                    XElement doc_Origen = _xubic.Element(this.cartaporte + "Origen");
                    XElement doc_Destino = _xubic.Element(this.cartaporte + "Destino");
                    XElement doc_Domicilio = _xubic.Element(this.cartaporte + "Domicilio");

                    if (doc_Origen != null)
                    {
                        CP10.CartaPorteUbicacionOrigen origen = new CP10.CartaPorteUbicacionOrigen();

                        // The attribute object is kept because presence, not value, decides
                        // NavegacionTraficoSpecified below. An empty NavegacionTrafico="" still
                        // counts as specified.
                        XAttribute att_NavegacionTrafico = doc_Origen.Attribute("NavegacionTrafico");

                        origen.IDOrigen = GetAttributeValueStr(doc_Origen, "IDOrigen");
                        origen.RFCRemitente = GetAttributeValueStr(doc_Origen, "RFCRemitente");
                        origen.NombreRemitente = GetAttributeValueStr(doc_Origen, "NombreRemitente");
                        origen.NumRegIdTrib = GetAttributeValueStr(doc_Origen, "NumRegIdTrib");
                        origen.ResidenciaFiscal = GetAttributeValueStr(doc_Origen, "ResidenciaFiscal");
                        origen.NumEstacion = GetAttributeValueStr(doc_Origen, "NumEstacion");
                        origen.NombreEstacion = GetAttributeValueStr(doc_Origen, "NombreEstacion");
                        if (att_NavegacionTrafico != null)
                        {
                            // Text equal to the Altura member's name, compared after ToUpper, maps
                            // to 0; any other value maps to 1. For example, "altura" gives 0 and
                            // "Cabotaje" gives 1.
                            origen.NavegacionTrafico = (CP10.CartaPorteUbicacionOrigenNavegacionTrafico)(att_NavegacionTrafico.Value.ToString().ToUpper() == CP10.CartaPorteUbicacionOrigenNavegacionTrafico.Altura.ToString().ToUpper() ? 0 : 1);
                            origen.NavegacionTraficoSpecified = true;
                        }
                        else
                            origen.NavegacionTraficoSpecified = false;

                        // The timestamp is copied as raw attribute text with no date parsing, so
                        // any format passes through unchanged, and an absent attribute gives "".
                        origen.FechaHoraSalida = GetAttributeValueStr(doc_Origen, "FechaHoraSalida");

                        ubicacion.Origen = origen;
                    }

                    if (doc_Destino != null)
                    {
                        CP10.CartaPorteUbicacionDestino destino = new CP10.CartaPorteUbicacionDestino();

                        XAttribute att_NavegacionTrafico = doc_Destino.Attribute("NavegacionTrafico");

                        destino.IDDestino = GetAttributeValueStr(doc_Destino, "IDDestino");
                        destino.RFCDestinatario = GetAttributeValueStr(doc_Destino, "RFCDestinatario");
                        destino.NombreDestinatario = GetAttributeValueStr(doc_Destino, "NombreDestinatario");
                        destino.NumRegIdTrib = GetAttributeValueStr(doc_Destino, "NumRegIdTrib");
                        destino.ResidenciaFiscal = GetAttributeValueStr(doc_Destino, "ResidenciaFiscal");
                        destino.NumEstacion = GetAttributeValueStr(doc_Destino, "NumEstacion");
                        destino.NombreEstacion = GetAttributeValueStr(doc_Destino, "NombreEstacion");
                        if (att_NavegacionTrafico != null)
                        {
                            // Same Altura-or-not mapping and presence-based Specified flag as for
                            // Origen, applied to the Destino enum type.
                            destino.NavegacionTrafico = (CP10.CartaPorteUbicacionDestinoNavegacionTrafico)(att_NavegacionTrafico.Value.ToString().ToUpper() == CP10.CartaPorteUbicacionDestinoNavegacionTrafico.Altura.ToString().ToUpper() ? 0 : 1);
                            destino.NavegacionTraficoSpecified = true;
                        }
                        else
                            destino.NavegacionTraficoSpecified = false;

                        destino.FechaHoraProgLlegada = GetAttributeValueStr(doc_Destino, "FechaHoraProgLlegada");
                        ubicacion.Destino = destino; ;
                    }

                    // The address is copied field by field as strings. Each missing attribute
                    // becomes "" through GetAttributeValueStr, never null.
                    if (doc_Domicilio != null)
                    {
                        CP10.CartaPorteUbicacionDomicilio domicilio = new CP10.CartaPorteUbicacionDomicilio();

                        domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                        domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                        domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                        domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                        domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                        domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                        domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                        domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                        domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                        domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                        ubicacion.Domicilio = domicilio;
                    }

                    ubicaciones.Add(ubicacion);
                }

                return ubicaciones;
            }
            catch (Exception ex)
            {
                // Failures inside the loop are rewrapped with this method's name. GetCartaPorte10
                // and GetCartaPorte then add their own prefixes in front of it.
                throw new Exception("GetCartaPorteUbicacion: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorteMercancias
        /// <summary>
        /// Obtiene las mercancías del complemento Carta Porte 1.0
        /// </summary>
        /// <param name="doc_Mercancias">Parámetro que contiene el nodo Mercancias</param>
        /// <returns>Retorna la información de las mercancías</returns>
        private CP10.CartaPorteMercancias GetCartaPorteMercancias(XElement doc_Mercancias)
        {
            try
            {
                // A new CartaPorteMercancias is always returned, even when Mercancias has no
                // attributes or children. In that case the numeric totals are 0 and the Mercancia
                // array is empty.
                CP10.CartaPorteMercancias info = new CP10.CartaPorteMercancias();
                List<CP10.CartaPorteMercanciasMercancia> mercancias = new List<CP10.CartaPorteMercanciasMercancia>();

                // Totals are read once from the Mercancias element itself and are not
                // cross-checked against the sum of the Mercancia children.
                info.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                info.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                info.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                // NumTotalMercancias comes from its attribute, not from counting children. A value
                // such as "3.0" fails Convert.ToInt32 and becomes 0.
                info.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                info.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");

                // Positive-value rule again. For example, PesoBrutoTotal="0.000" parses to 0 and
                // leaves the flag false, exactly as if the attribute were absent.
                info.PesoBrutoTotalSpecified = info.PesoBrutoTotal > 0 ? true : false;
                info.PesoNetoTotalSpecified = info.PesoNetoTotal > 0 ? true : false;

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay alguno de ellos.
                var nodesMercancias = doc_Mercancias.Elements().ToArray();

                //Mercancías […] ¿Cuándo una carta porte puede incluir varias mercancías?
                //=> Ese tipo de casos ocurren, por ejemplo, en transportes de carga consolidados o en los transportes que atienden múltiples puntos de entrega, 
                //en estos casos se incluirá más de una mercancía en la carta porte. Estas no necesariamente están ligadas a la carta de porte de 
                //manera uno a uno, es decir el campo: BienesTransp, no necesariamente tiene que ser el mismo valor, puede ser que un camión 
                //traslade tanto cerveza como refrescos.

                var arrNodeMercancia = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte + "Mercancia");

                // Only Mercancia children in the 1.0 namespace are read, in document order.
                // Transport-mode siblings are picked up separately further down from the same
                // nodesMercancias array.
                foreach (var node in arrNodeMercancia)
                {
                    var _mercancia = new CP10.CartaPorteMercanciasMercancia();

                    _mercancia.BienesTransp = GetAttributeValueStr(node, "BienesTransp");
                    _mercancia.ClaveSTCC = GetAttributeValueStr(node, "ClaveSTCC");
                    _mercancia.Descripcion = GetAttributeValueStr(node, "Descripcion");
                    _mercancia.Cantidad = GetAttributeValueDecimal(node, "Cantidad");
                    _mercancia.ClaveUnidad = GetAttributeValueStr(node, "ClaveUnidad");
                    _mercancia.Unidad = GetAttributeValueStr(node, "Unidad");
                    _mercancia.Dimensiones = GetAttributeValueStr(node, "Dimensiones");

                    if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(node, "MaterialPeligroso")))
                    {
                        // A value equal to the Sí member's name, case-insensitively, maps to 0;
                        // any other non-blank text maps to 1. A blank attribute leaves
                        // MaterialPeligroso at its default and the Specified flag false.
                        _mercancia.MaterialPeligroso = (CP10.CartaPorteMercanciasMercanciaMaterialPeligroso)(GetAttributeValueStr(node, "MaterialPeligroso").ToUpper() == CP10.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper() ? 0 : 1);
                        // This check cannot be true for an enum name, so the flag ends up true
                        // whenever the block above runs.
                        _mercancia.MaterialPeligrosoSpecified = string.IsNullOrWhiteSpace(_mercancia.MaterialPeligroso.ToString()) ? false : true;
                    }

                    _mercancia.CveMaterialPeligroso = GetAttributeValueStr(node, "CveMaterialPeligroso");
                    _mercancia.Embalaje = GetAttributeValueStr(node, "Embalaje");
                    _mercancia.DescripEmbalaje = GetAttributeValueStr(node, "DescripEmbalaje");
                    _mercancia.PesoEnKg = GetAttributeValueDecimal(node, "PesoEnKg");
                    _mercancia.ValorMercancia = GetAttributeValueDecimal(node, "ValorMercancia");
                    _mercancia.Moneda = GetAttributeValueStr(node, "Moneda");
                    _mercancia.FraccionArancelaria = GetAttributeValueStr(node, "FraccionArancelaria");
                    _mercancia.UUIDComercioExt = GetAttributeValueStr(node, "UUIDComercioExt");

                    // A Cantidad of 0, or one that is absent or unparsable, leaves
                    // CantidadSpecified false.
                    _mercancia.CantidadSpecified = _mercancia.Cantidad > 0;

                    //Obtener los Elementos hijos del nodo Mercancia para validar si hay alguno de ellos.
                    var nodeMercancia = node.Elements().ToArray();

                    // Only direct children of this Mercancia are searched, so CantidadTransporta
                    // elements nested deeper are not collected.
                    var arrNodeCantidadTransporta = Array.FindAll(nodeMercancia, x => x.Name == this.cartaporte + "CantidadTransporta");

                    // When no CantidadTransporta child exists, the property is left unset rather
                    // than given an empty array.
                    if (arrNodeCantidadTransporta.Length > 0)
                    {
                        List<CP10.CartaPorteMercanciasMercanciaCantidadTransporta> cantidadesTransportadas = new List<CP10.CartaPorteMercanciasMercanciaCantidadTransporta>();

                        //CantidadTransporta[0..999]
                        foreach (var nodeChild in arrNodeCantidadTransporta)
                        {
                            var cantidadTransporta = new CP10.CartaPorteMercanciasMercanciaCantidadTransporta();

                            cantidadTransporta.Cantidad = GetAttributeValueDecimal(nodeChild, "Cantidad");
                            cantidadTransporta.IDOrigen = GetAttributeValueStr(nodeChild, "IDOrigen");
                            cantidadTransporta.IDDestino = GetAttributeValueStr(nodeChild, "IDDestino");
                            cantidadTransporta.CvesTransporte = GetAttributeValueStr(nodeChild, "CvesTransporte");

                            cantidadesTransportadas.Add(cantidadTransporta);
                        }

                        _mercancia.CantidadTransporta = cantidadesTransportadas.ToArray();
                    }

                    // Only the first DetalleMercancia child is read. Its weights follow the
                    // 0-on-missing rule of GetAttributeValueDecimal.
                    var nodeDetalleMercancia = node.Element(this.cartaporte + "DetalleMercancia");
                    if (nodeDetalleMercancia != null)
                    {
                        var detalleMercancia = new CP10.CartaPorteMercanciasMercanciaDetalleMercancia();

                        detalleMercancia.UnidadPeso = GetAttributeValueStr(nodeDetalleMercancia, "UnidadPeso");
                        detalleMercancia.PesoBruto = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoBruto");
                        detalleMercancia.PesoNeto = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoNeto");
                        detalleMercancia.PesoTara = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoTara");
                        detalleMercancia.NumPiezas = GetAttributeValueInt(nodeDetalleMercancia, "NumPiezas");
                        // The attribute is read and converted a second time. NumPiezas="4" sets
                        // the flag true, and "0" or a missing attribute leaves it false.
                        detalleMercancia.NumPiezasSpecified = GetAttributeValueInt(nodeDetalleMercancia, "NumPiezas") > 0 ? true : false;

                        _mercancia.DetalleMercancia = detalleMercancia;
                    }

                    mercancias.Add(_mercancia);
                }

                // Assigned unconditionally, so Mercancia is an empty array, never unset, when no
                // Mercancia children exist.
                info.Mercancia = mercancias.ToArray();

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay un AutotransporteFederal.
                //El complemento CartaPorte sólo acepta UNO de los Medio de transporte según corresponda, por lo que no debe incluirse más de uno en un mismo comprobante.

                var arrNodeAutotransporteFederal = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte + "AutotransporteFederal");

                // The section is built only when exactly one such element exists. With none, or
                // with two or more, AutotransporteFederal stays unset and no error is raised.
                if (arrNodeAutotransporteFederal.Length == 1)
                {
                    var autotransporteFederal = new CP10.CartaPorteMercanciasAutotransporteFederal();
                    autotransporteFederal.PermSCT = GetAttributeValueStr(arrNodeAutotransporteFederal[0], "PermSCT");
                    autotransporteFederal.NumPermisoSCT = GetAttributeValueStr(arrNodeAutotransporteFederal[0], "NumPermisoSCT");
                    autotransporteFederal.NombreAseg = GetAttributeValueStr(arrNodeAutotransporteFederal[0], "NombreAseg");
                    autotransporteFederal.NumPolizaSeguro = GetAttributeValueStr(arrNodeAutotransporteFederal[0], "NumPolizaSeguro");

                    // IdentificacionVehicular is optional. When it is absent, the property stays
                    // unset, while the permit and insurance strings above are still filled.
                    var nodeIdentificacionVehicular = arrNodeAutotransporteFederal[0].Element(this.cartaporte + "IdentificacionVehicular");
                    if (nodeIdentificacionVehicular != null)
                    {
                        CP10.CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular identificacionVehicular = new CP10.CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular();

                        identificacionVehicular.ConfigVehicular = GetAttributeValueStr(nodeIdentificacionVehicular, "ConfigVehicular");
                        identificacionVehicular.PlacaVM = GetAttributeValueStr(nodeIdentificacionVehicular, "PlacaVM");
                        // The model year goes through GetAttributeValueInt, so a missing or
                        // non-integer year becomes 0.
                        identificacionVehicular.AnioModeloVM = GetAttributeValueInt(nodeIdentificacionVehicular, "AnioModeloVM");
                        autotransporteFederal.IdentificacionVehicular = identificacionVehicular;
                    }

                    //Obtener los Elementos hijos del nodo AutotransporteFederal para validar si hay Remolques.
                    var nodeIdentificacionVehiculares = arrNodeAutotransporteFederal[0].Elements().ToArray();

                    // Each Remolque child of the Remolques elements found directly under
                    // AutotransporteFederal becomes one Remolque entry.
                    var arrNodeRemolques = nodeIdentificacionVehiculares.Where(x => x.Name == this.cartaporte + "Remolques").Elements(this.cartaporte + "Remolque").ToArray();

                    // Remolques is only assigned when at least one Remolque was found. Otherwise
                    // it stays unset.
                    if (arrNodeRemolques.Length > 0)
                    {
                        List<CP10.CartaPorteMercanciasAutotransporteFederalRemolque> remolques = new List<CP10.CartaPorteMercanciasAutotransporteFederalRemolque>();

                        //Remolque[0..2]
                        foreach (var nodeChild in arrNodeRemolques)
                        {
                            var remolque = new CP10.CartaPorteMercanciasAutotransporteFederalRemolque();
                            remolque.SubTipoRem = GetAttributeValueStr(nodeChild, "SubTipoRem");
                            remolque.Placa = GetAttributeValueStr(nodeChild, "Placa");

                            remolques.Add(remolque);
                        }

                        autotransporteFederal.Remolques = remolques.ToArray();
                    }

                    // Each transport mode is evaluated independently. A document carrying both
                    // AutotransporteFederal and TransporteAereo gets both properties filled.
                    info.AutotransporteFederal = autotransporteFederal;
                }

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay un TransporteAereo.
                var arrNodeTransporteAereo = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte + "TransporteAereo");

                // Same exactly-one rule: two TransporteAereo elements result in none being read.
                if (arrNodeTransporteAereo.Length == 1)
                {
                    var transporteAereo = new CP10.CartaPorteMercanciasTransporteAereo();

                    transporteAereo.PermSCT = GetAttributeValueStr(arrNodeTransporteAereo[0], "PermSCT");
                    transporteAereo.NumPermisoSCT = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumPermisoSCT");
                    transporteAereo.MatriculaAeronave = GetAttributeValueStr(arrNodeTransporteAereo[0], "MatriculaAeronave");
                    transporteAereo.NombreAseg = GetAttributeValueStr(arrNodeTransporteAereo[0], "NombreAseg");
                    transporteAereo.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumPolizaSeguro");
                    transporteAereo.NumeroGuia = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumeroGuia");
                    transporteAereo.LugarContrato = GetAttributeValueStr(arrNodeTransporteAereo[0], "LugarContrato");
                    transporteAereo.RFCTransportista = GetAttributeValueStr(arrNodeTransporteAereo[0], "RFCTransportista");
                    transporteAereo.CodigoTransportista = GetAttributeValueStr(arrNodeTransporteAereo[0], "CodigoTransportista");
                    transporteAereo.NumRegIdTribTranspor = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumRegIdTribTranspor");
                    transporteAereo.ResidenciaFiscalTranspor = GetAttributeValueStr(arrNodeTransporteAereo[0], "ResidenciaFiscalTranspor");
                    transporteAereo.NombreTransportista = GetAttributeValueStr(arrNodeTransporteAereo[0], "NombreTransportista");
                    transporteAereo.RFCEmbarcador = GetAttributeValueStr(arrNodeTransporteAereo[0], "RFCEmbarcador");
                    transporteAereo.NumRegIdTribEmbarc = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumRegIdTribEmbarc");
                    transporteAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(arrNodeTransporteAereo[0], "ResidenciaFiscalEmbarc");
                    transporteAereo.NombreEmbarcador = GetAttributeValueStr(arrNodeTransporteAereo[0], "NombreEmbarcador");

                    info.TransporteAereo = transporteAereo;
                }

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay un TransporteFerroviario.
                var arrNodeTransporteFerroviario = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte + "TransporteFerroviario");

                // TransporteFerroviario follows the exactly-one rule too. Its Carro and
                // DerechosDePaso lists are then gathered from the same array of direct children.
                if (arrNodeTransporteFerroviario.Length == 1)
                {
                    var transporteFerroviario = new CP10.CartaPorteMercanciasTransporteFerroviario();

                    transporteFerroviario.TipoDeServicio = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "TipoDeServicio");
                    transporteFerroviario.NombreAseg = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "NombreAseg");
                    transporteFerroviario.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "NumPolizaSeguro");
                    transporteFerroviario.Concesionario = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "Concesionario");

                    //Obtener los Elementos hijos del nodo TransporteFerroviario para validar si hay Carro.
                    var nodeTransporteFerroviarios = arrNodeTransporteFerroviario[0].Elements().ToArray();

                    // Cars are read in document order. Each may carry its own Contenedor children,
                    // handled in the nested loop.
                    var arrNodeCarro = Array.FindAll(nodeTransporteFerroviarios, x => x.Name == this.cartaporte + "Carro");

                    if (arrNodeCarro.Length > 0)
                    {
                        List<CP10.CartaPorteMercanciasTransporteFerroviarioCarro> carros = new List<CP10.CartaPorteMercanciasTransporteFerroviarioCarro>();

                        //Carro[0..999]
                        foreach (var nodeChild in arrNodeCarro)
                        {
                            var carro = new CP10.CartaPorteMercanciasTransporteFerroviarioCarro();
                            carro.TipoCarro = GetAttributeValueStr(nodeChild, "TipoCarro");
                            carro.MatriculaCarro = GetAttributeValueStr(nodeChild, "MatriculaCarro");
                            carro.GuiaCarro = GetAttributeValueStr(nodeChild, "GuiaCarro");
                            carro.ToneladasNetasCarro = GetAttributeValueDecimal(nodeChild, "ToneladasNetasCarro");

                            //Obtener los Elementos hijos del nodo TransporteFerroviario/Carro para validar si hay Contenedor.
                            var nodeCarros = nodeChild.Elements().ToArray();

                            // Only Contenedor elements directly under this Carro count. Those
                            // under TransporteMaritimo are read by a different branch with a
                            // different entity type.
                            var arrNodeContenedor = Array.FindAll(nodeCarros, x => x.Name == this.cartaporte + "Contenedor");

                            if (arrNodeContenedor.Length > 0)
                            {
                                List<CP10.CartaPorteMercanciasTransporteFerroviarioCarroContenedor> contenedores = new List<CP10.CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();

                                //Contenedor[0..1]
                                foreach (var nodeChild2 in arrNodeContenedor)
                                {
                                    var contenedor = new CP10.CartaPorteMercanciasTransporteFerroviarioCarroContenedor();

                                    contenedor.TipoContenedor = GetAttributeValueStr(nodeChild2, "TipoContenedor");
                                    contenedor.PesoContenedorVacio = GetAttributeValueDecimal(nodeChild2, "PesoContenedorVacio");
                                    contenedor.PesoNetoMercancia = GetAttributeValueDecimal(nodeChild2, "PesoNetoMercancia");

                                    contenedores.Add(contenedor);
                                }

                                // Each car's Contenedor stays unset when it has none, so consumers
                                // see unset and not an empty array.
                                carro.Contenedor = contenedores.ToArray();
                            }

                            carros.Add(carro);
                        }

                        transporteFerroviario.Carro = carros.ToArray();
                    }

                    //Obtener los Elementos hijos del nodo TransporteFerroviario para validar si hay DerechoDePaso.
                    var arrNodeDerechoDePaso = Array.FindAll(nodeTransporteFerroviarios, x => x.Name == this.cartaporte + "DerechosDePaso");

                    // Each DerechosDePaso element becomes one entry of the DerechosDePaso array.
                    if (arrNodeDerechoDePaso.Length > 0)
                    {
                        List<CP10.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> derechosDePasos = new List<CP10.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        //DerechoDePaso[0..99]
                        foreach (var nodeChild in arrNodeDerechoDePaso)
                        {
                            var derechosDePaso = new CP10.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();

                            derechosDePaso.TipoDerechoDePaso = GetAttributeValueStr(nodeChild, "TipoDerechoDePaso");
                            derechosDePaso.KilometrajePagado = GetAttributeValueDecimal(nodeChild, "KilometrajePagado");

                            derechosDePasos.Add(derechosDePaso);
                        }

                        transporteFerroviario.DerechosDePaso = derechosDePasos.ToArray();
                    }

                    info.TransporteFerroviario = transporteFerroviario;
                }

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay un TransporteMaritimo.
                var arrNodeTransporteMaritimo = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte + "TransporteMaritimo");

                // Exactly-one rule again for the maritime section. The dimension flags are set
                // after all attributes are copied.
                if (arrNodeTransporteMaritimo.Length == 1)
                {
                    var transporteMaritimo = new CP10.CartaPorteMercanciasTransporteMaritimo();

                    transporteMaritimo.PermSCT = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "PermSCT");
                    transporteMaritimo.NumPermisoSCT = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumPermisoSCT");
                    transporteMaritimo.NombreAseg = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreAseg");
                    transporteMaritimo.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumPolizaSeguro");
                    transporteMaritimo.TipoEmbarcacion = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "TipoEmbarcacion");
                    transporteMaritimo.Matricula = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "Matricula");
                    transporteMaritimo.NumeroOMI = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumeroOMI");
                    transporteMaritimo.AnioEmbarcacion = GetAttributeValueInt(arrNodeTransporteMaritimo[0], "AnioEmbarcacion");
                    transporteMaritimo.NombreEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreEmbarc");
                    transporteMaritimo.NacionalidadEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NacionalidadEmbarc");
                    transporteMaritimo.UnidadesDeArqBruto = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "UnidadesDeArqBruto");
                    transporteMaritimo.TipoCarga = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "TipoCarga");
                    transporteMaritimo.NumCertITC = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumCertITC");
                    transporteMaritimo.Eslora = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Eslora");
                    transporteMaritimo.Manga = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Manga");
                    transporteMaritimo.Calado = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Calado");
                    transporteMaritimo.LineaNaviera = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "LineaNaviera");
                    transporteMaritimo.NombreAgenteNaviero = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreAgenteNaviero");
                    transporteMaritimo.NumAutorizacionNaviero = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumAutorizacionNaviero");
                    transporteMaritimo.NumViaje = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumViaje");
                    transporteMaritimo.NumConocEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumConocEmbarc");

                    // The year is an int, and an int's ToString is never blank.
                    // AnioEmbarcacionSpecified is therefore true whenever this section is read,
                    // even when the year came back as 0.
                    transporteMaritimo.AnioEmbarcacionSpecified = string.IsNullOrWhiteSpace(transporteMaritimo.AnioEmbarcacion.ToString()) ? false : true;
                    // Calado, Eslora and Manga use the positive-value rule. For example,
                    // Eslora="120.5" sets EsloraSpecified true, and a missing Manga leaves
                    // MangaSpecified false.
                    transporteMaritimo.CaladoSpecified = transporteMaritimo.Calado > 0 ? true : false;
                    transporteMaritimo.EsloraSpecified = transporteMaritimo.Eslora > 0 ? true : false;
                    transporteMaritimo.MangaSpecified = transporteMaritimo.Manga > 0 ? true : false;

                    //Obtener los Elementos hijos del nodo TransporteMaritimo para validar si hay Contenedor.
                    var nodeTransporteMaritimos = arrNodeTransporteMaritimo[0].Elements().ToArray();

                    // Only direct Contenedor children of TransporteMaritimo are collected, in
                    // document order.
                    var arrNodeContenedor = Array.FindAll(nodeTransporteMaritimos, x => x.Name == this.cartaporte + "Contenedor");

                    if (arrNodeContenedor.Length > 0)
                    {
                        List<CP10.CartaPorteMercanciasTransporteMaritimoContenedor> contenedores = new List<CP10.CartaPorteMercanciasTransporteMaritimoContenedor>();

                        //Contenedor[0..99]
                        foreach (var nodeChild in arrNodeContenedor)
                        {
                            var contenedor = new CP10.CartaPorteMercanciasTransporteMaritimoContenedor();

                            contenedor.MatriculaContenedor = GetAttributeValueStr(nodeChild, "MatriculaContenedor");
                            contenedor.TipoContenedor = GetAttributeValueStr(nodeChild, "TipoContenedor");
                            contenedor.NumPrecinto = GetAttributeValueStr(nodeChild, "NumPrecinto");

                            contenedores.Add(contenedor);
                        }

                        transporteMaritimo.Contenedor = contenedores.ToArray();
                    }

                    info.TransporteMaritimo = transporteMaritimo;
                }

                // The returned object can carry several transport modes, or none, depending on
                // which single elements were present.
                return info;
            }
            catch (Exception ex)
            {
                // Wrapped with this method's name. GetCartaPorte10 and GetCartaPorte then prepend
                // their own prefixes.
                throw new Exception("GetCartaPorteMercancias: " + ex.Message);
            }
        }
        #endregion

        #region GetFiguraTransporte
        /// <summary>
        /// Obtiene la figura de transporte del complemento Carta Porte 1.0
        /// </summary>
        /// <param name="doc_FiguraTransporte">Parámetro que contiene el nodo FiguraTransporte</param>
        /// <returns>Retorna la información de la figura de transporte</returns>
        private CP10.CartaPorteFiguraTransporte GetFiguraTransporte(XElement doc_FiguraTransporte)
        {
            try
            {
                // Always returns an object, even when FiguraTransporte is empty. In that case,
                // only CveTransporte is set, possibly to "".
                CP10.CartaPorteFiguraTransporte info = new CP10.CartaPorteFiguraTransporte();

                info.CveTransporte = GetAttributeValueStr(doc_FiguraTransporte, "CveTransporte");

                //Obtener los Elementos hijos del nodo FiguraTransporte para validar si hay alguno de ellos.
                var nodeFiguraTransportes = doc_FiguraTransporte.Elements().ToArray();

                //<xs:element ref="Operadores" minOccurs="0"/> 
                //<xs:element ref="Propietario" minOccurs="0" maxOccurs="999"/> 
                //<xs:element ref="Arrendatario" minOccurs="0" maxOccurs="999"/> 
                //<xs:element ref="Notificado" minOccurs="0" maxOccurs="999"/>
                var nodeOperadores = doc_FiguraTransporte.Element(this.cartaporte + "Operadores");
                // Only the first Operadores element is read. The Operador children are then taken
                // from it alone.
                if (nodeOperadores != null)
                {
                    //Los que se repiten pueden aparecer en cualquier orden.
                    var niDups = nodeOperadores.Elements().ToArray();

                    // Operador children are gathered from the Operadores element, not from
                    // FiguraTransporte directly.
                    var arrNodeOperador = Array.FindAll(niDups, x => x.Name == this.cartaporte + "Operador");

                    if (arrNodeOperador.Length > 0)
                    {
                        List<CP10.CartaPorteFiguraTransporteOperadoresOperador> operadores = new List<CP10.CartaPorteFiguraTransporteOperadoresOperador>();

                        //Operador[0..1]
                        foreach (var nodeOperador in arrNodeOperador)
                        {
                            CP10.CartaPorteFiguraTransporteOperadoresOperador operador = new CP10.CartaPorteFiguraTransporteOperadoresOperador();

                            operador.RFCOperador = GetAttributeValueStr(nodeOperador, "RFCOperador");
                            operador.NumLicencia = GetAttributeValueStr(nodeOperador, "NumLicencia");
                            operador.NombreOperador = GetAttributeValueStr(nodeOperador, "NombreOperador");
                            operador.NumRegIdTribOperador = GetAttributeValueStr(nodeOperador, "NumRegIdTribOperador");
                            operador.ResidenciaFiscalOperador = GetAttributeValueStr(nodeOperador, "ResidenciaFiscalOperador");

                            var doc_Domicilio = nodeOperador.Element(this.cartaporte + "Domicilio");
                            if (doc_Domicilio != null)
                            {
                                var domicilio = new CP10.CartaPorteFiguraTransporteOperadoresOperadorDomicilio();

                                domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                                domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                                domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                                domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                                domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                                domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                                domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                                domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                                domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                                domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                                operador.Domicilio = domicilio;
                            }
                            operadores.Add(operador);
                        }
                        // The entity exposes a jagged array, and every Operador found is placed
                        // into one inner array. For example, three operators give
                        // Operadores.Length 1 and Operadores[0].Length 3.
                        info.Operadores = new CP10.CartaPorteFiguraTransporteOperadoresOperador[][] { operadores.ToArray() };
                    }
                }

                // The first Propietario acts only as a presence test. When it exists, every
                // Propietario sibling is collected from the full child array in document order.
                var nodePropietario = doc_FiguraTransporte.Element(this.cartaporte + "Propietario");

                if (nodePropietario != null)
                {
                    //Obtener los nodos FiguraTransporte/Propietario.
                    //Los que se repiten pueden aparecer en cualquier orden.
                    var niDups = Array.FindAll(nodeFiguraTransportes, x => x.Name == this.cartaporte + "Propietario");

                    //Nodo - Propietario
                    if (niDups.Length > 0)
                    {
                        // Each Propietario gets its own optional Domicilio. A missing address
                        // leaves that property unset without affecting the other owners.
                        List<CP10.CartaPorteFiguraTransportePropietario> propietarios = new List<CP10.CartaPorteFiguraTransportePropietario>();

                        //Propietario[0..999]
                        foreach (var nodeOperador in niDups)
                        {
                            CP10.CartaPorteFiguraTransportePropietario propietario = new CP10.CartaPorteFiguraTransportePropietario();

                            propietario.RFCPropietario = GetAttributeValueStr(nodeOperador, "RFCPropietario");
                            propietario.NombrePropietario = GetAttributeValueStr(nodeOperador, "NombrePropietario");
                            propietario.NumRegIdTribPropietario = GetAttributeValueStr(nodeOperador, "NumRegIdTribPropietario");
                            propietario.ResidenciaFiscalPropietario = GetAttributeValueStr(nodeOperador, "ResidenciaFiscalPropietario");

                            var doc_Domicilio = nodeOperador.Element(this.cartaporte + "Domicilio");
                            if (doc_Domicilio != null)
                            {
                                var domicilio = new CP10.CartaPorteFiguraTransportePropietarioDomicilio();

                                domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                                domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                                domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                                domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                                domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                                domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                                domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                                domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                                domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                                domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                                propietario.Domicilio = domicilio;
                            }

                            propietarios.Add(propietario);
                        }
                        // Owners are written in the order they appeared in the document.
                        info.Propietario = propietarios.ToArray();
                    }
                }

                //Obtener los nodos FiguraTransporte/Arrendatario.
                var arrNodeArrendatario = Array.FindAll(nodeFiguraTransportes, x => x.Name == this.cartaporte + "Arrendatario");

                // Arrendatario and Notificado are collected straight from the child array, without
                // the presence test used for Propietario. The result is the same: the property
                // stays unset when there are none.
                if (arrNodeArrendatario.Length > 0)
                {
                    List<CP10.CartaPorteFiguraTransporteArrendatario> arrendatarios = new List<CP10.CartaPorteFiguraTransporteArrendatario>();

                    foreach (var nodeArrendatario in arrNodeArrendatario)
                    {
                        var arrendatario = new CP10.CartaPorteFiguraTransporteArrendatario();

                        arrendatario.RFCArrendatario = GetAttributeValueStr(nodeArrendatario, "RFCArrendatario");
                        arrendatario.NombreArrendatario = GetAttributeValueStr(nodeArrendatario, "NombreArrendatario");
                        arrendatario.NumRegIdTribArrendatario = GetAttributeValueStr(nodeArrendatario, "NumRegIdTribArrendatario");
                        arrendatario.ResidenciaFiscalArrendatario = GetAttributeValueStr(nodeArrendatario, "ResidenciaFiscalArrendatario");

                        var doc_Domicilio = nodeArrendatario.Element(this.cartaporte + "Domicilio");
                        if (doc_Domicilio != null)
                        {
                            var domicilio = new CP10.CartaPorteFiguraTransporteArrendatarioDomicilio();

                            domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                            domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                            domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                            domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                            domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                            domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                            domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                            domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                            domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                            domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                            arrendatario.Domicilio = domicilio;
                        }
                        arrendatarios.Add(arrendatario);
                    }
                    info.Arrendatario = arrendatarios.ToArray();
                }

                //Obtener los nodos FiguraTransporte/Notificado.
                var arrNodeNotificado = Array.FindAll(nodeFiguraTransportes, x => x.Name == this.cartaporte + "Notificado");

                // Each Notificado follows the same pattern: four identity strings plus an optional
                // Domicilio copied field by field.
                if (arrNodeNotificado.Length > 0)
                {
                    List<CP10.CartaPorteFiguraTransporteNotificado> notificados = new List<CP10.CartaPorteFiguraTransporteNotificado>();

                    foreach (var nodeNotificado in arrNodeNotificado)
                    {
                        var notificado = new CP10.CartaPorteFiguraTransporteNotificado();

                        notificado.RFCNotificado = GetAttributeValueStr(nodeNotificado, "RFCNotificado");
                        notificado.NombreNotificado = GetAttributeValueStr(nodeNotificado, "NombreNotificado");
                        notificado.NumRegIdTribNotificado = GetAttributeValueStr(nodeNotificado, "NumRegIdTribNotificado");
                        notificado.ResidenciaFiscalNotificado = GetAttributeValueStr(nodeNotificado, "ResidenciaFiscalNotificado");

                        var doc_Domicilio = nodeNotificado.Element(this.cartaporte + "Domicilio");
                        if (doc_Domicilio != null)
                        {
                            var domicilio = new CP10.CartaPorteFiguraTransporteNotificadoDomicilio();

                            domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                            domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                            domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                            domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                            domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                            domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                            domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                            domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                            domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                            domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                            notificado.Domicilio = domicilio;
                        }
                        notificados.Add(notificado);
                    }
                    info.Notificado = notificados.ToArray();
                }

                // Sections with no matching children leave their properties unset rather than
                // empty.
                return info;
            }
            catch (Exception ex)
            {
                // The prefix matches the one used by the 2.0 figure reader, so the message alone
                // does not show which version failed.
                throw new Exception("GetFiguraTransporte: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorte20
        /// <summary>
        /// Obtiene la información del complemento Carta Porte 2.0
        /// </summary>
        /// <param name="xml">Parámetro que contiene el xml en formato string</param>
        /// <returns>Retorna la información de la Carta Porte</returns>
        public CP20.CartaPorte GetCartaPorte20(string xml)
        {
            try
            {
                // Same null contract as the 1.0 reader: null unless a Complemento element and a
                // 2.0 CartaPorte element are both found.
                CP20.CartaPorte cartaPorte = null;

                XElement xmlDoc;
                try
                {
                    xmlDoc = XElement.Parse(xml);
                }
                catch (Exception)
                {
                    // Unlike the 1.0 reader, the parser's own error text is dropped here, so the
                    // message only says that the XML could not be read.
                    throw new Exception("No fue posible obtener el elemento. Verificar el .XML");
                }

                // CFDI 3 first, then CFDI 4, matching only direct children of the root, as in the
                // 1.0 reader.
                XElement doc_Complemento = xmlDoc.Element(this.cfdi + "Complemento");

                if (doc_Complemento == null)
                    doc_Complemento = xmlDoc.Element(this.cfdi4 + "Complemento");

                if (doc_Complemento != null)
                {
                    // Only elements in the 2.0 namespace match. A document whose CartaPorte is 1.0
                    // produces null here even though it is well formed.
                    XElement doc_CartaPorte = doc_Complemento.Element(this.cartaporte20 + "CartaPorte");

                    if (doc_CartaPorte != null)
                    {
                        cartaPorte = new CP20.CartaPorte();
                        cartaPorte.Version = GetAttributeValueStr(doc_CartaPorte, "Version");

                        //Opcional
                        if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(doc_CartaPorte, "TranspInternac")))
                            cartaPorte.TranspInternac = (CP20.CartaPorteTranspInternac)(GetAttributeValueStr(doc_CartaPorte, "TranspInternac").ToUpper() == CP20.CartaPorteTranspInternac.Sí.ToString().ToUpper() ? 0 : 1);

                        //Opcional
                        if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(doc_CartaPorte, "EntradaSalidaMerc")))
                        {
                            // Entrada, matched case-insensitively, maps to 0, and any other
                            // non-blank text maps to 1. The flag on the next line is true whenever
                            // this block runs.
                            cartaPorte.EntradaSalidaMerc = (CP20.CartaPorteEntradaSalidaMerc)(GetAttributeValueStr(doc_CartaPorte, "EntradaSalidaMerc").ToUpper() == CP20.CartaPorteEntradaSalidaMerc.Entrada.ToString().ToUpper() ? 0 : 1);
                            cartaPorte.EntradaSalidaMercSpecified = string.IsNullOrWhiteSpace(cartaPorte.EntradaSalidaMerc.ToString()) ? false : true; ;
                        }

                        // PaisOrigenDestino exists only in 2.0 and is copied as raw text, or ""
                        // when absent.
                        cartaPorte.PaisOrigenDestino = GetAttributeValueStr(doc_CartaPorte, "PaisOrigenDestino");
                        cartaPorte.ViaEntradaSalida = GetAttributeValueStr(doc_CartaPorte, "ViaEntradaSalida");
                        cartaPorte.TotalDistRec = GetAttributeValueDecimal(doc_CartaPorte, "TotalDistRec");

                        cartaPorte.TotalDistRecSpecified = cartaPorte.TotalDistRec > 0 ? true : false;

                        XElement doc_Ubicaciones = doc_CartaPorte.Element(this.cartaporte20 + "Ubicaciones");
                        if (doc_Ubicaciones != null)
                        {
                            // Location parsing for 2.0 uses a flat per-location layout with
                            // TipoUbicacion, instead of the Origen and Destino children used in
                            // 1.0.
                            cartaPorte.Ubicaciones = GetCartaPorteUbicacion20(doc_Ubicaciones).ToArray();
                        }

                        XElement doc_Mercancias = doc_CartaPorte.Element(this.cartaporte20 + "Mercancias");
                        if (doc_Mercancias != null)
                        {
                            cartaPorte.Mercancias = GetCartaPorteMercancias20(doc_Mercancias);
                        }

                        XElement doc_FiguraTransporte = doc_CartaPorte.Element(this.cartaporte20 + "FiguraTransporte");
                        if (doc_FiguraTransporte != null)
                        {
                            // In 2.0 the figure section is a list of TiposFigura. It is converted
                            // to the array the entity expects and is always an array, possibly
                            // empty, when FiguraTransporte exists.
                            cartaPorte.FiguraTransporte = GetFiguraTransporte20(doc_FiguraTransporte).ToArray();
                        }
                    }
                }

                return cartaPorte;
            }
            catch (Exception ex)
            {
                // The same prefix as the 1.0 reader, so the caller sees "GetCartaPorte:
                // GetCartaPorte: " for any failure reached through GetCartaPorte.
                throw new Exception("GetCartaPorte: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorteUbicacion20
        /// <summary>
        /// Obtiene las ubicaciones del complemento Carta Porte 2.0
        /// </summary>
        /// <param name="doc_Ubicaciones">Parámetro que contiene el nodo Ubicaciones</param>
        /// <returns>Retorna la lista de ubicaciones</returns>
        private List<CP20.CartaPorteUbicacion> GetCartaPorteUbicacion20(XElement doc_Ubicaciones)
        {
            try
            {
                List<CP20.CartaPorteUbicacion> ubicaciones = new List<CP20.CartaPorteUbicacion>();

                // As in the 1.0 location reader, every child node is taken in document order and
                // becomes one entry.
                foreach (XNode xUbic in doc_Ubicaciones.Nodes())
                {
                    CP20.CartaPorteUbicacion ubicacion = new CP20.CartaPorteUbicacion();

                    // The separate parse yields a standalone element for each location, and its
                    // attributes are read from that copy.
                    XElement doc_Ubicacion = XElement.Parse(xUbic.ToString());

                    // Read once into a local variable so that the blank check and the mapping use
                    // the same text.
                    var tipoUbicacion = GetAttributeValueStr(doc_Ubicacion, "TipoUbicacion");

                    // Reversed compared with the other mappings: text equal to the Destino
                    // member's name gives 1, and any other non-blank text gives 0. A blank or
                    // missing attribute leaves the enum at its default.
                    if (!String.IsNullOrWhiteSpace(tipoUbicacion))
                        ubicacion.TipoUbicacion = (CP20.CartaPorteUbicacionTipoUbicacion)(tipoUbicacion.ToUpper() == CP20.CartaPorteUbicacionTipoUbicacion.Destino.ToString().ToUpper() ? 1 : 0);

                    ubicacion.IDUbicacion = GetAttributeValueStr(doc_Ubicacion, "IDUbicacion");
                    ubicacion.RFCRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "RFCRemitenteDestinatario");
                    ubicacion.NombreRemitenteDestinatario = GetAttributeValueStr(doc_Ubicacion, "NombreRemitenteDestinatario");
                    ubicacion.NumRegIdTrib = GetAttributeValueStr(doc_Ubicacion, "NumRegIdTrib");
                    ubicacion.ResidenciaFiscal = GetAttributeValueStr(doc_Ubicacion, "ResidenciaFiscal");
                    ubicacion.NumEstacion = GetAttributeValueStr(doc_Ubicacion, "NumEstacion");
                    ubicacion.NombreEstacion = GetAttributeValueStr(doc_Ubicacion, "NombreEstacion");

                    // NavegacionTraficoSpecified depends on whether the attribute exists, so an
                    // empty value still counts as specified.
                    XAttribute att_NavegacionTrafico = doc_Ubicacion.Attribute("NavegacionTrafico");
                    if (att_NavegacionTrafico != null)
                    {
                        // Altura, matched case-insensitively, gives 0, and any other value gives
                        // 1.
                        ubicacion.NavegacionTrafico = (CP20.CartaPorteUbicacionNavegacionTrafico)(att_NavegacionTrafico.Value.ToString().ToUpper() == CP20.CartaPorteUbicacionNavegacionTrafico.Altura.ToString().ToUpper() ? 0 : 1);
                        ubicacion.NavegacionTraficoSpecified = true;
                    }
                    else
                        ubicacion.NavegacionTraficoSpecified = false;

                    // In 2.0 a single timestamp field serves both departures and arrivals. It is
                    // copied as text without any parsing.
                    ubicacion.FechaHoraSalidaLlegada = GetAttributeValueStr(doc_Ubicacion, "FechaHoraSalidaLlegada");
                    ubicacion.TipoEstacion = GetAttributeValueStr(doc_Ubicacion, "TipoEstacion");
                    ubicacion.DistanciaRecorrida = GetAttributeValueDecimal(doc_Ubicacion, "DistanciaRecorrida");

                    // Positive-value rule. For example, DistanciaRecorrida="0" or an absent
                    // attribute leaves the flag false, while "35.2" sets it true.
                    ubicacion.DistanciaRecorridaSpecified = ubicacion.DistanciaRecorrida > 0 ? true : false;

                    // Only the first Domicilio under the location is read. When there is none, the
                    // property stays unset.
                    XElement doc_Domicilio = doc_Ubicacion.Element(this.cartaporte20 + "Domicilio");

                    if (doc_Domicilio != null)
                    {
                        CP20.CartaPorteUbicacionDomicilio domicilio = new CP20.CartaPorteUbicacionDomicilio();

                        domicilio.Calle = GetAttributeValueStr(doc_Domicilio, "Calle");
                        domicilio.NumeroExterior = GetAttributeValueStr(doc_Domicilio, "NumeroExterior");
                        domicilio.NumeroInterior = GetAttributeValueStr(doc_Domicilio, "NumeroInterior");
                        domicilio.Colonia = GetAttributeValueStr(doc_Domicilio, "Colonia");
                        domicilio.Localidad = GetAttributeValueStr(doc_Domicilio, "Localidad");
                        domicilio.Referencia = GetAttributeValueStr(doc_Domicilio, "Referencia");
                        domicilio.Municipio = GetAttributeValueStr(doc_Domicilio, "Municipio");
                        domicilio.Estado = GetAttributeValueStr(doc_Domicilio, "Estado");
                        domicilio.Pais = GetAttributeValueStr(doc_Domicilio, "Pais");
                        domicilio.CodigoPostal = GetAttributeValueStr(doc_Domicilio, "CodigoPostal");

                        ubicacion.Domicilio = domicilio;
                    }

                    ubicaciones.Add(ubicacion);
                }

                return ubicaciones;
            }
            catch (Exception ex)
            {
                // Wrapped with this method's name. GetCartaPorte20 and GetCartaPorte then add
                // their prefixes.
                throw new Exception("GetCartaPorteUbicacion20: " + ex.Message);
            }
        }
        #endregion

        #region GetCartaPorteMercancias20
        /// <summary>
        /// Obtiene las mercancías del complemento Carta Porte 2.0
        /// </summary>
        /// <param name="doc_Mercancias">Parámetro que contiene el nodo Mercancias</param>
        /// <returns>Retorna la información de las mercancías</returns>
        private CP20.CartaPorteMercancias GetCartaPorteMercancias20(XElement doc_Mercancias)
        {
            try
            {
                CP20.CartaPorteMercancias info = new CP20.CartaPorteMercancias();
                List<CP20.CartaPorteMercanciasMercancia> mercancias = new List<CP20.CartaPorteMercanciasMercancia>();

                // The totals are read directly from Mercancias attributes. The 2.0 reader sets
                // only PesoNetoTotalSpecified, following the note below.
                info.PesoBrutoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoBrutoTotal");
                info.UnidadPeso = GetAttributeValueStr(doc_Mercancias, "UnidadPeso");
                info.PesoNetoTotal = GetAttributeValueDecimal(doc_Mercancias, "PesoNetoTotal");
                info.NumTotalMercancias = GetAttributeValueInt(doc_Mercancias, "NumTotalMercancias");
                info.CargoPorTasacion = GetAttributeValueDecimal(doc_Mercancias, "CargoPorTasacion");

                //PesoBrutoTotalSpecified	true | false
                //Imposible realizar cálculo, el campo es de uso simple y puede capturarse con decimales o sin decimales, por ejemplo 456, 456.0 o 456.000,
                //los tres son iguales (3 veces cero al final), así que no se puede considerar ese valor como válido.

                info.PesoNetoTotalSpecified = info.PesoNetoTotal > 0 ? true : false;

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay alguno de ellos.
                var nodesMercancias = doc_Mercancias.Elements().ToArray();

                // Mercancia children in the 2.0 namespace are processed in document order. The
                // transport-mode elements are looked up later in the same array.
                var arrNodeMercancia = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte20 + "Mercancia");

                foreach (var nodeMercancia in arrNodeMercancia)
                {
                    var _mercancia = new CP20.CartaPorteMercanciasMercancia();

                    _mercancia.BienesTransp = this.GetAttributeValueStr(nodeMercancia, "BienesTransp");
                    _mercancia.ClaveSTCC = this.GetAttributeValueStr(nodeMercancia, "ClaveSTCC");
                    _mercancia.Descripcion = this.GetAttributeValueStr(nodeMercancia, "Descripcion");
                    _mercancia.Cantidad = this.GetAttributeValueDecimal(nodeMercancia, "Cantidad");
                    _mercancia.ClaveUnidad = this.GetAttributeValueStr(nodeMercancia, "ClaveUnidad");
                    _mercancia.Unidad = this.GetAttributeValueStr(nodeMercancia, "Unidad");
                    _mercancia.Dimensiones = this.GetAttributeValueStr(nodeMercancia, "Dimensiones");

                    if (!String.IsNullOrWhiteSpace(GetAttributeValueStr(nodeMercancia, "MaterialPeligroso")))
                    {
                        // Sí, matched case-insensitively, gives 0, and any other non-blank text
                        // gives 1. The Specified flag that follows is true whenever this block
                        // runs.
                        _mercancia.MaterialPeligroso = (CP20.CartaPorteMercanciasMercanciaMaterialPeligroso)(GetAttributeValueStr(nodeMercancia, "MaterialPeligroso").ToUpper() == CP20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí.ToString().ToUpper() ? 0 : 1);
                        _mercancia.MaterialPeligrosoSpecified = string.IsNullOrWhiteSpace(_mercancia.MaterialPeligroso.ToString()) ? false : true;
                    }

                    _mercancia.CveMaterialPeligroso = this.GetAttributeValueStr(nodeMercancia, "CveMaterialPeligroso");
                    _mercancia.Embalaje = this.GetAttributeValueStr(nodeMercancia, "Embalaje");
                    _mercancia.DescripEmbalaje = this.GetAttributeValueStr(nodeMercancia, "DescripEmbalaje");
                    _mercancia.PesoEnKg = this.GetAttributeValueDecimal(nodeMercancia, "PesoEnKg");
                    _mercancia.ValorMercancia = this.GetAttributeValueDecimal(nodeMercancia, "ValorMercancia");
                    _mercancia.Moneda = this.GetAttributeValueStr(nodeMercancia, "Moneda");
                    _mercancia.FraccionArancelaria = this.GetAttributeValueStr(nodeMercancia, "FraccionArancelaria");
                    _mercancia.UUIDComercioExt = this.GetAttributeValueStr(nodeMercancia, "UUIDComercioExt");

                    //Obtener los Elementos hijos del nodo Mercancia para validar si hay alguno de ellos.
                    var niDups = nodeMercancia.Elements().ToArray();

                    // Pedimentos elements are direct children of Mercancia. Each one becomes an
                    // entry holding only its Pedimento string.
                    var arrNodePedimentos = Array.FindAll(niDups, x => x.Name == this.cartaporte20 + "Pedimentos");

                    // When there are no Pedimentos, the property stays unset, not empty.
                    if (arrNodePedimentos.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasMercanciaPedimentos> pedimentos = new List<CP20.CartaPorteMercanciasMercanciaPedimentos>();

                        //Pedimentos[0..999]
                        foreach (var nodePedimentos in arrNodePedimentos)
                        {
                            var _pedimentos = new CP20.CartaPorteMercanciasMercanciaPedimentos();
                            _pedimentos.Pedimento = GetAttributeValueStr(nodePedimentos, "Pedimento");
                            pedimentos.Add(_pedimentos);
                        }
                        _mercancia.Pedimentos = pedimentos.ToArray();
                    }

                    //Obtener los Elementos hijos del nodo Mercancia para validar si hay alguno de ellos.
                    var niDups2 = nodeMercancia.Elements().ToArray();

                    // Each identification-guide entry copies two strings and a decimal weight. A
                    // missing or unparsable weight becomes 0.
                    var arrNodeGuiasIdentificacion = Array.FindAll(niDups2, x => x.Name == this.cartaporte20 + "GuiasIdentificacion");

                    if (arrNodeGuiasIdentificacion.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasMercanciaGuiasIdentificacion> giasIdentificaciones = new List<CP20.CartaPorteMercanciasMercanciaGuiasIdentificacion>();

                        //GuiasIdentificacion[0..999]
                        foreach (var nodeGuiaIdentificacion in arrNodeGuiasIdentificacion)
                        {
                            var _giasIdentificaciones = new CP20.CartaPorteMercanciasMercanciaGuiasIdentificacion();

                            _giasIdentificaciones.NumeroGuiaIdentificacion = GetAttributeValueStr(nodeGuiaIdentificacion, "NumeroGuiaIdentificacion");
                            _giasIdentificaciones.DescripGuiaIdentificacion = GetAttributeValueStr(nodeGuiaIdentificacion, "DescripGuiaIdentificacion");
                            _giasIdentificaciones.PesoGuiaIdentificacion = GetAttributeValueDecimal(nodeGuiaIdentificacion, "PesoGuiaIdentificacion");

                            giasIdentificaciones.Add(_giasIdentificaciones);
                        }
                        _mercancia.GuiasIdentificacion = giasIdentificaciones.ToArray();
                    }

                    //Obtener los Elementos hijos del nodo Mercancia para validar si hay alguno de ellos.
                    var niDups3 = nodeMercancia.Elements().ToArray();
                    // Same CantidadTransporta handling as in 1.0, with four values per entry kept
                    // in document order.
                    var arrNodeCantidadTransportas = Array.FindAll(niDups3, x => x.Name == this.cartaporte20 + "CantidadTransporta");

                    if (arrNodeCantidadTransportas.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasMercanciaCantidadTransporta> cantidadesTransportadas = new List<CP20.CartaPorteMercanciasMercanciaCantidadTransporta>();

                        //CantidadTransporta[0..999]
                        foreach (var nodeCantidadTransporta in arrNodeCantidadTransportas)
                        {
                            var _cantidadesTransportadas = new CP20.CartaPorteMercanciasMercanciaCantidadTransporta();

                            _cantidadesTransportadas.Cantidad = GetAttributeValueDecimal(nodeCantidadTransporta, "Cantidad");
                            _cantidadesTransportadas.IDOrigen = GetAttributeValueStr(nodeCantidadTransporta, "IDOrigen");
                            _cantidadesTransportadas.IDDestino = GetAttributeValueStr(nodeCantidadTransporta, "IDDestino");
                            _cantidadesTransportadas.CvesTransporte = GetAttributeValueStr(nodeCantidadTransporta, "CvesTransporte");

                            cantidadesTransportadas.Add(_cantidadesTransportadas);
                        }
                        _mercancia.CantidadTransporta = cantidadesTransportadas.ToArray();
                    }

                    // The 2.0 detail reads UnidadPesoMerc instead of the 1.0 UnidadPeso attribute.
                    // NumPiezasSpecified is true only for a positive count.
                    var nodeDetalleMercancia = nodeMercancia.Element(this.cartaporte20 + "DetalleMercancia");
                    if (nodeDetalleMercancia != null)
                    {
                        var detalleMercancia = new CP20.CartaPorteMercanciasMercanciaDetalleMercancia();

                        detalleMercancia.UnidadPesoMerc = GetAttributeValueStr(nodeDetalleMercancia, "UnidadPesoMerc");
                        detalleMercancia.PesoBruto = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoBruto");
                        detalleMercancia.PesoNeto = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoNeto");
                        detalleMercancia.PesoTara = GetAttributeValueDecimal(nodeDetalleMercancia, "PesoTara");
                        detalleMercancia.NumPiezas = GetAttributeValueInt(nodeDetalleMercancia, "NumPiezas");
                        detalleMercancia.NumPiezasSpecified = GetAttributeValueInt(nodeDetalleMercancia, "NumPiezas") > 0 ? true : false;

                        _mercancia.DetalleMercancia = detalleMercancia;
                    }

                    mercancias.Add(_mercancia);
                }

                // Always assigned, so it is an empty array when the document has no Mercancia
                // children.
                info.Mercancia = mercancias.ToArray();

                //Obtener los Elementos hijos del nodo Mercancias para validar si hay un Autotransporte.
                var arrNodeAutotransporte = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte20 + "Autotransporte");

                ///////////////////////////////////////////////
                /// CartaPorte20 => Todos los medios de transporte son EXCLUYENTES, no pueden aparece mas de uno en un mismo comprobante!
                ///////////////////////////////////////////////
                //<xs:element name="Autotransporte" type="cartaporte20:CartaPorteMercancíasAutotransporte" minOccurs="0"/>
                //<xs:element name="TransporteMaritimo" type="cartaporte20:CartaPorteMercancíasTransporteMaritimo" minOccurs="0"/>
                //<xs:element name="TransporteAereo" type="cartaporte20:CartaPorteMercancíasTransporteAéreo" minOccurs="0"/>
                //<xs:element name="TransporteFerroviario" type="cartaporte20:CartaPorteMercancíasTransporteFerroviario" minOccurs="0"/>

                //Este elemento arrNodeAutotransporte valida que se presente un Nodo llamado Autotransporte.
                if (arrNodeAutotransporte.Length == 1)
                {
                    var autotransporte = new CP20.CartaPorteMercanciasAutotransporte();
                    // Permit fields come from the single Autotransporte element. Its
                    // IdentificacionVehicular and Seguros children are optional and each is built
                    // only when present.
                    autotransporte.PermSCT = GetAttributeValueStr(arrNodeAutotransporte[0], "PermSCT");
                    autotransporte.NumPermisoSCT = GetAttributeValueStr(arrNodeAutotransporte[0], "NumPermisoSCT");

                    var nodeIdentificacionVehicular = arrNodeAutotransporte[0].Element(this.cartaporte20 + "IdentificacionVehicular");
                    if (nodeIdentificacionVehicular != null)
                    {
                        autotransporte.IdentificacionVehicular = new CP20.CartaPorteMercanciasAutotransporteIdentificacionVehicular();
                        autotransporte.IdentificacionVehicular.ConfigVehicular = GetAttributeValueStr(nodeIdentificacionVehicular, "ConfigVehicular");
                        autotransporte.IdentificacionVehicular.PlacaVM = GetAttributeValueStr(nodeIdentificacionVehicular, "PlacaVM");
                        autotransporte.IdentificacionVehicular.AnioModeloVM = GetAttributeValueInt(nodeIdentificacionVehicular, "AnioModeloVM");
                    }

                    // Seguros is built only when the element exists. Every policy string defaults
                    // to "", and PrimaSeguro defaults to 0 when absent.
                    var nodeSeguros = arrNodeAutotransporte[0].Element(this.cartaporte20 + "Seguros");
                    if (nodeSeguros != null)
                    {
                        autotransporte.Seguros = new CP20.CartaPorteMercanciasAutotransporteSeguros();
                        autotransporte.Seguros.AseguraRespCivil = GetAttributeValueStr(nodeSeguros, "AseguraRespCivil");
                        autotransporte.Seguros.PolizaRespCivil = GetAttributeValueStr(nodeSeguros, "PolizaRespCivil");
                        autotransporte.Seguros.AseguraMedAmbiente = GetAttributeValueStr(nodeSeguros, "AseguraMedAmbiente");
                        autotransporte.Seguros.PolizaMedAmbiente = GetAttributeValueStr(nodeSeguros, "PolizaMedAmbiente");
                        autotransporte.Seguros.AseguraCarga = GetAttributeValueStr(nodeSeguros, "AseguraCarga");
                        autotransporte.Seguros.PolizaCarga = GetAttributeValueStr(nodeSeguros, "PolizaCarga");
                        autotransporte.Seguros.PrimaSeguro = GetAttributeValueDecimal(nodeSeguros, "PrimaSeguro");
                    }

                    var nDupsAutotransporte = arrNodeAutotransporte[0].Elements().ToArray();

                    // Each Remolque child of the Remolques elements under Autotransporte becomes
                    // one Remolque entry.
                    var arrNodeRemolques = nDupsAutotransporte.Where(x => x.Name == this.cartaporte20 + "Remolques").Elements(this.cartaporte20 + "Remolque").ToArray();

                    // Trailers come from every Remolques child of Autotransporte. When none are
                    // found, Remolques stays unset.
                    if (arrNodeRemolques.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasAutotransporteRemolque> remolques = new List<CP20.CartaPorteMercanciasAutotransporteRemolque>();

                        foreach (var node in arrNodeRemolques)
                        {
                            var remolque = new CP20.CartaPorteMercanciasAutotransporteRemolque();
                            remolque.SubTipoRem = GetAttributeValueStr(node, "SubTipoRem");
                            remolque.Placa = GetAttributeValueStr(node, "Placa");
                            remolques.Add(remolque);
                        }

                        autotransporte.Remolques = remolques.ToArray();
                    }

                    // Set only when exactly one Autotransporte element exists. Two or more are
                    // silently ignored.
                    info.Autotransporte = autotransporte;
                }

                //<xs:element name="TransporteAereo" type="cartaporte20:CartaPorteMercancíasTransporteAéreo" minOccurs="0"/>
                var arrNodeTransporteAereo = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte20 + "TransporteAereo");

                // The exactly-one rule also applies to the aerial section in 2.0, which reads
                // fewer carrier fields than the 1.0 version.
                if (arrNodeTransporteAereo.Length == 1)
                {
                    var transporteAereo = new CP20.CartaPorteMercanciasTransporteAereo();
                    transporteAereo.PermSCT = GetAttributeValueStr(arrNodeTransporteAereo[0], "PermSCT");
                    transporteAereo.NumPermisoSCT = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumPermisoSCT");
                    transporteAereo.MatriculaAeronave = GetAttributeValueStr(arrNodeTransporteAereo[0], "MatriculaAeronave");
                    transporteAereo.NombreAseg = GetAttributeValueStr(arrNodeTransporteAereo[0], "NombreAseg");
                    transporteAereo.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumPolizaSeguro");
                    transporteAereo.NumeroGuia = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumeroGuia");
                    transporteAereo.LugarContrato = GetAttributeValueStr(arrNodeTransporteAereo[0], "LugarContrato");
                    transporteAereo.CodigoTransportista = GetAttributeValueStr(arrNodeTransporteAereo[0], "CodigoTransportista");
                    transporteAereo.RFCEmbarcador = GetAttributeValueStr(arrNodeTransporteAereo[0], "RFCEmbarcador");
                    transporteAereo.NumRegIdTribEmbarc = GetAttributeValueStr(arrNodeTransporteAereo[0], "NumRegIdTribEmbarc");
                    transporteAereo.ResidenciaFiscalEmbarc = GetAttributeValueStr(arrNodeTransporteAereo[0], "ResidenciaFiscalEmbarc");
                    transporteAereo.NombreEmbarcador = GetAttributeValueStr(arrNodeTransporteAereo[0], "NombreEmbarcador");
                    info.TransporteAereo = transporteAereo;
                }

                //<xs:element name="TransporteFerroviario" type="cartaporte20:CartaPorteMercancíasTransporteFerroviario" minOccurs="0"/>
                var arrNodeTransporteFerroviario = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte20 + "TransporteFerroviario");

                // When exactly one rail section exists, TipoDeTrafico is read along with the same
                // Carro, Contenedor and DerechosDePaso structure as in 1.0.
                if (arrNodeTransporteFerroviario.Length == 1)
                {
                    var transporteFerroviario = new CP20.CartaPorteMercanciasTransporteFerroviario();
                    transporteFerroviario.TipoDeServicio = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "TipoDeServicio");
                    transporteFerroviario.TipoDeTrafico = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "TipoDeTrafico");
                    transporteFerroviario.NombreAseg = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "NombreAseg");
                    transporteFerroviario.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteFerroviario[0], "NumPolizaSeguro");

                    var nDupsTransporteFerroviario = arrNodeTransporteFerroviario[0].Elements().ToArray();
                    // Cars and rights-of-way are both filtered from this one array of direct
                    // children of TransporteFerroviario.
                    var arrNodeCarro = Array.FindAll(nDupsTransporteFerroviario, x => x.Name == this.cartaporte20 + "Carro");

                    if (arrNodeCarro.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasTransporteFerroviarioCarro> carros = new List<CP20.CartaPorteMercanciasTransporteFerroviarioCarro>();

                        foreach (var node in arrNodeCarro)
                        {
                            var carro = new CP20.CartaPorteMercanciasTransporteFerroviarioCarro();
                            carro.TipoCarro = GetAttributeValueStr(node, "TipoCarro");
                            carro.MatriculaCarro = GetAttributeValueStr(node, "MatriculaCarro");
                            carro.GuiaCarro = GetAttributeValueStr(node, "GuiaCarro");
                            carro.ToneladasNetasCarro = GetAttributeValueDecimal(node, "ToneladasNetasCarro");

                            var nDupsCarros = node.Elements().ToArray();
                            // Containers are taken only from directly under each car, and each
                            // car's list stays unset when it has none.
                            var arrNodeContenedor = Array.FindAll(nDupsCarros, x => x.Name == this.cartaporte20 + "Contenedor");

                            if (arrNodeContenedor.Length > 0)
                            {
                                List<CP20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor> contenedores = new List<CP20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor>();

                                foreach (var nodecontenedor in arrNodeContenedor)
                                {
                                    var contenedor = new CP20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor();
                                    contenedor.TipoContenedor = GetAttributeValueStr(nodecontenedor, "TipoContenedor");
                                    contenedor.PesoContenedorVacio = GetAttributeValueDecimal(nodecontenedor, "PesoContenedorVacio");
                                    contenedor.PesoNetoMercancia = GetAttributeValueDecimal(nodecontenedor, "PesoNetoMercancia");

                                    contenedores.Add(contenedor);
                                }

                                carro.Contenedor = contenedores.ToArray();
                            }

                            carros.Add(carro);
                        }

                        transporteFerroviario.Carro = carros.ToArray();
                    }

                    // Each DerechosDePaso element becomes one entry. KilometrajePagado becomes 0
                    // when it is missing or not numeric.
                    var arrNodeDerechoDePaso = Array.FindAll(nDupsTransporteFerroviario, x => x.Name == this.cartaporte20 + "DerechosDePaso");

                    if (arrNodeDerechoDePaso.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso> derechosDePasos = new List<CP20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso>();

                        foreach (var node in arrNodeDerechoDePaso)
                        {
                            var derechosDePaso = new CP20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso();
                            derechosDePaso.TipoDerechoDePaso = GetAttributeValueStr(node, "TipoDerechoDePaso");
                            derechosDePaso.KilometrajePagado = GetAttributeValueDecimal(node, "KilometrajePagado");

                            derechosDePasos.Add(derechosDePaso);
                        }

                        transporteFerroviario.DerechosDePaso = derechosDePasos.ToArray();
                    }

                    info.TransporteFerroviario = transporteFerroviario;
                }

                //<xs:element name="TransporteMaritimo" type="cartaporte20:CartaPorteMercancíasTransporteMaritimo" minOccurs="0"/>
                var arrNodeTransporteMaritimo = Array.FindAll(nodesMercancias, x => x.Name == this.cartaporte20 + "TransporteMaritimo");

                // Maritime data follows the exactly-one rule, with the same attribute set and flag
                // rules as the 1.0 reader.
                if (arrNodeTransporteMaritimo.Length == 1)
                {
                    var transporteMaritimo = new CP20.CartaPorteMercanciasTransporteMaritimo();
                    transporteMaritimo.PermSCT = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "PermSCT");
                    transporteMaritimo.NumPermisoSCT = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumPermisoSCT");
                    transporteMaritimo.NombreAseg = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreAseg");
                    transporteMaritimo.NumPolizaSeguro = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumPolizaSeguro");
                    transporteMaritimo.TipoEmbarcacion = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "TipoEmbarcacion");
                    transporteMaritimo.Matricula = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "Matricula");
                    transporteMaritimo.NumeroOMI = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumeroOMI");
                    transporteMaritimo.AnioEmbarcacion = GetAttributeValueInt(arrNodeTransporteMaritimo[0], "AnioEmbarcacion");
                    transporteMaritimo.NombreEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreEmbarc");
                    transporteMaritimo.NacionalidadEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NacionalidadEmbarc");
                    transporteMaritimo.UnidadesDeArqBruto = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "UnidadesDeArqBruto");
                    transporteMaritimo.TipoCarga = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "TipoCarga");
                    transporteMaritimo.NumCertITC = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumCertITC");
                    transporteMaritimo.Eslora = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Eslora");
                    transporteMaritimo.Manga = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Manga");
                    transporteMaritimo.Calado = GetAttributeValueDecimal(arrNodeTransporteMaritimo[0], "Calado");
                    transporteMaritimo.LineaNaviera = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "LineaNaviera");
                    transporteMaritimo.NombreAgenteNaviero = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NombreAgenteNaviero");
                    transporteMaritimo.NumAutorizacionNaviero = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumAutorizacionNaviero");
                    transporteMaritimo.NumViaje = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumViaje");
                    transporteMaritimo.NumConocEmbarc = GetAttributeValueStr(arrNodeTransporteMaritimo[0], "NumConocEmbarc");

                    // Always true once this section is read, because an int's ToString is never
                    // blank, even when the year came back as 0.
                    transporteMaritimo.AnioEmbarcacionSpecified = string.IsNullOrWhiteSpace(transporteMaritimo.AnioEmbarcacion.ToString()) ? false : true;
                    transporteMaritimo.CaladoSpecified = transporteMaritimo.Calado > 0 ? true : false;
                    transporteMaritimo.EsloraSpecified = transporteMaritimo.Eslora > 0 ? true : false;
                    transporteMaritimo.MangaSpecified = transporteMaritimo.Manga > 0 ? true : false;

                    //Obtener los Elementos hijos del nodo TransporteMaritimo para validar si hay Contenedor.
                    var nodeTransporteMaritimos = arrNodeTransporteMaritimo[0].Elements().ToArray();

                    // Only Contenedor children directly under TransporteMaritimo are collected, in
                    // document order.
                    var arrNodeContenedor = Array.FindAll(nodeTransporteMaritimos, x => x.Name == this.cartaporte20 + "Contenedor");

                    if (arrNodeContenedor.Length > 0)
                    {
                        List<CP20.CartaPorteMercanciasTransporteMaritimoContenedor> contenedores = new List<CP20.CartaPorteMercanciasTransporteMaritimoContenedor>();

                        //Contenedor[0..99]
                        foreach (var nodeChild in arrNodeContenedor)
                        {
                            var contenedor = new CP20.CartaPorteMercanciasTransporteMaritimoContenedor();

                            contenedor.MatriculaContenedor = GetAttributeValueStr(nodeChild, "MatriculaContenedor");
                            contenedor.TipoContenedor = GetAttributeValueStr(nodeChild, "TipoContenedor");
                            contenedor.NumPrecinto = GetAttributeValueStr(nodeChild, "NumPrecinto");

                            contenedores.Add(contenedor);
                        }

                        transporteMaritimo.Contenedor = contenedores.ToArray();
                    }

                    info.TransporteMaritimo = transporteMaritimo;
                }

                // As in 1.0, several transport modes can be filled at once, since each is tested
                // independently.
                return info;
            }
            catch (Exception ex)
            {
                // This prefix matches the 1.0 goods reader, so the message does not reveal which
                // schema version was being read.
                throw new Exception("GetCartaPorteMercancias: " + ex.Message);
            }
        }
        #endregion

        #region GetFiguraTransporte20
        /// <summary>
        /// Obtiene las figuras de transporte del complemento Carta Porte 2.0
        /// </summary>
        /// <param name="doc_FiguraTransporte">Parámetro que contiene el nodo FiguraTransporte</param>
        /// <returns>Retorna la lista de figuras de transporte</returns>
        private List<CP20.CartaPorteTiposFigura> GetFiguraTransporte20(XElement doc_FiguraTransporte)
        {
            try
            {
                // An empty list is returned when FiguraTransporte has no TiposFigura children, and
                // the caller then stores an empty array.
                List<CP20.CartaPorteTiposFigura> info = new List<CP20.CartaPorteTiposFigura>();

                //Obtener los Elementos hijos del nodo FiguraTransporte para validar si hay alguno de ellos.
                var nodeFiguraTransportes = doc_FiguraTransporte.Elements().ToArray();

                //Los que se repiten pueden aparecer en cualquier orden.
                var niDups = Array.FindAll(nodeFiguraTransportes, x => x.Name == this.cartaporte20 + "TiposFigura");

                // Each TiposFigura element becomes one entry, in document order, with identity
                // strings and optional children.
                foreach (var node in niDups)
                {
                    var tiposFigura = new CP20.CartaPorteTiposFigura();
                    // A fresh list is created for each figure, so parts never leak from one figure
                    // into the next.
                    List<CP20.CartaPorteTiposFiguraPartesTransporte> partesTransporte = new List<CP20.CartaPorteTiposFiguraPartesTransporte>();

                    tiposFigura.TipoFigura = GetAttributeValueStr(node, "TipoFigura");
                    tiposFigura.RFCFigura = GetAttributeValueStr(node, "RFCFigura");
                    tiposFigura.NumLicencia = GetAttributeValueStr(node, "NumLicencia");
                    tiposFigura.NombreFigura = GetAttributeValueStr(node, "NombreFigura");
                    tiposFigura.NumRegIdTribFigura = GetAttributeValueStr(node, "NumRegIdTribFigura");
                    tiposFigura.ResidenciaFiscalFigura = GetAttributeValueStr(node, "ResidenciaFiscalFigura");

                    var niNodes = node.Elements().ToArray();

                    var arrNodeDomicilio = Array.FindAll(niNodes, x => x.Name == this.cartaporte20 + "Domicilio");

                    // Only the first Domicilio child is used. Any further Domicilio elements under
                    // the same figure are ignored.
                    if (arrNodeDomicilio.Length > 0)
                    {
                        tiposFigura.Domicilio = new CP20.CartaPorteTiposFiguraDomicilio();
                        tiposFigura.Domicilio.Calle = GetAttributeValueStr(arrNodeDomicilio[0], "Calle");
                        tiposFigura.Domicilio.NumeroExterior = GetAttributeValueStr(arrNodeDomicilio[0], "NumeroExterior");
                        tiposFigura.Domicilio.NumeroInterior = GetAttributeValueStr(arrNodeDomicilio[0], "NumeroInterior");
                        tiposFigura.Domicilio.Colonia = GetAttributeValueStr(arrNodeDomicilio[0], "Colonia");
                        tiposFigura.Domicilio.Localidad = GetAttributeValueStr(arrNodeDomicilio[0], "Localidad");
                        tiposFigura.Domicilio.Referencia = GetAttributeValueStr(arrNodeDomicilio[0], "Referencia");
                        tiposFigura.Domicilio.Municipio = GetAttributeValueStr(arrNodeDomicilio[0], "Municipio");
                        tiposFigura.Domicilio.Estado = GetAttributeValueStr(arrNodeDomicilio[0], "Estado");
                        tiposFigura.Domicilio.Pais = GetAttributeValueStr(arrNodeDomicilio[0], "Pais");
                        tiposFigura.Domicilio.CodigoPostal = GetAttributeValueStr(arrNodeDomicilio[0], "CodigoPostal");
                    }

                    //Obtener los nodos PartesTransporte de la figura.
                    var nodePartesTransporte = Array.FindAll(niNodes, x => x.Name == this.cartaporte20 + "PartesTransporte");

                    //Los que se repiten pueden aparecer en cualquier orden.
                    foreach (var nodechild in nodePartesTransporte)
                    {
                        var child = new CP20.CartaPorteTiposFiguraPartesTransporte();

                        child.ParteTransporte = GetAttributeValueStr(nodechild, "ParteTransporte");

                        partesTransporte.Add(child);
                    }

                    // Always assigned. A figure with no PartesTransporte gets an empty array,
                    // unlike most optional collections in this class, which stay unset.
                    tiposFigura.PartesTransporte = partesTransporte.ToArray();

                    info.Add(tiposFigura);
                }

                // The caller converts this list to an array, and list order matches document
                // order.
                return info;
            }
            catch (Exception ex)
            {
                // The message prefix is shared with the 1.0 figure reader.
                throw new Exception("GetFiguraTransporte: " + ex.Message);
            }
        }
        #endregion

        #region Metodos Genericos
        /// <summary>
        /// Retorna el valor de un atributo de un elemento en string, si no encuentra regresa vacío.
        /// </summary>
        /// <param name="element">Parámetro que contiene el elemento al que se le quiere consultar un Atributo</param>
        /// <param name="attributeName">Parámetro que contiene el nombre del Atributo al que se le quiere consultar el valor</param>
        /// <returns></returns>
        private string GetAttributeValueStr(XElement element, string attributeName)
        {
            // A null element, a blank attribute name and a missing attribute all end in the same
            // "" return. Callers therefore never receive null from this helper.
            if (element != null)
            {
                if (!String.IsNullOrWhiteSpace(attributeName))
                {
                    // Attribute lookup uses a name with no namespace, which matches how CFDI
                    // complements write their attributes.
                    XAttribute att = element.Attribute(attributeName);
                    if (att != null)
                    {
                        return att.Value;
                    }
                }
            }
            // The value "" is the single marker for every absence case, so an attribute explicitly
            // set to "" looks the same as a missing one.
            return "";
        }

        /// <summary>
        /// Retorna el valor de un atributo de un elemento en decimal, si no encuentra regresa cero.
        /// </summary>
        /// <param name="element">Parámetro que contiene el elemento al que se le quiere consultar un Atributo</param>
        /// <param name="attributeName">Parámetro que contiene el nombre del Atributo al que se le quiere consultar el valor</param>
        /// <returns></returns>
        private decimal GetAttributeValueDecimal(XElement element, string attributeName)
        {
            // The string helper runs first, so null elements and missing attributes reach the
            // parse as "" and return 0 without throwing.
            var data = GetAttributeValueStr(element, attributeName);

            try
            {
                if (!String.IsNullOrWhiteSpace(data))
                {
                    // Convert.ToDecimal follows the current thread culture. Under a culture that
                    // uses "." as the decimal separator, "456.000" gives 456.000, and "12,5" is
                    // read by that culture's rules rather than as 12.5.
                    return Convert.ToDecimal(data);
                }

                return 0;
            }
            catch
            {
                // Any conversion failure, such as "abc" or a value beyond decimal range, returns 0
                // instead of propagating the error.
                return 0;
            }
        }

        /// <summary>
        /// Retorna el valor de un atributo de un elemento en entero, si no encuentra regresa cero.
        /// </summary>
        /// <param name="element">Parámetro que contiene el elemento al que se le quiere consultar un Atributo</param>
        /// <param name="attributeName">Parámetro que contiene el nombre del Atributo al que se le quiere consultar el valor</param>
        /// <returns></returns>
        private int GetAttributeValueInt(XElement element, string attributeName)
        {
            // The same absence handling as the decimal helper, ending in 0 for a null element or a
            // missing attribute.
            string data = this.GetAttributeValueStr(element, attributeName);

            try
            {
                if (!String.IsNullOrWhiteSpace(data))
                {
                    // Convert.ToInt32 accepts only whole-number text. For example, "2019" gives
                    // 2019, while "2019.0" throws and falls into the catch, returning 0.
                    return Convert.ToInt32(data);
                }

                return 0;
            }
            catch
            {
                // Overflowing values such as "99999999999" also end up here and return 0.
                return 0;
            }
        }

        /// <summary>
        /// Public and also usable on its own. It returns "1.0", "2.0" or "" and never null, with
        /// the full exception text on malformed XML as its only failure.
        /// </summary>
        public string GetVersion(string xml)
        {
            XElement xmlData;
            try
            {
                // Parsing happens again here even though the readers parse the same string,
                // because this method only receives the raw string.
                xmlData = XElement.Parse(xml);
            }
            catch (Exception ex)
            {
                throw new Exception("No fue posible obtener el elemento. Verificar el XML: " + ex);
            }

            // Looks under CFDI 3 first, then CFDI 4, checking only direct children of the root,
            // consistent with both readers.
            XElement complementoDoc = xmlData.Element(this.cfdi + "Complemento");

            if (complementoDoc == null)
                complementoDoc = xmlData.Element(this.cfdi4 + "Complemento");

            if (complementoDoc != null)
            {
                //1.0 Carta Porte
                XElement doc_CartaPorte = complementoDoc.Element(this.cartaporte + "CartaPorte");
                // The 1.0 namespace is checked first. If a Complemento somehow held both
                // generations, "1.0" would win and the 2.0 element would be ignored.
                if (doc_CartaPorte != null)
                    return "1.0";

                //2.0 Carta Porte
                doc_CartaPorte = complementoDoc.Element(this.cartaporte20 + "CartaPorte");
                // Reached only when no 1.0 CartaPorte exists. A match returns "2.0", which
                // GetCartaPorte dispatches to GetCartaPorte20.
                if (doc_CartaPorte != null)
                    return "2.0";
            }

            // Returned when there is no Complemento element, or no CartaPorte in either namespace,
            // which leads GetCartaPorte to return null.
            return "";
        }
        #endregion
    }
}
