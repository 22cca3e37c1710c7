/*
 * Defines plain data classes that XmlSerializer turns into CartaPorte complement XML and reads
 * back from it. CartaPorte sits at the top, and the other classes hang off it as nested elements.
 * Scalar properties map to XML attributes, and class or array properties map to child elements
 * named after the property, so the object graph mirrors the element tree. No class holds logic:
 * callers build the graph and set each XSpecified flag for the optional numbers and enums they
 * want written. Null strings, objects and arrays are left out, while value-type properties without
 * a flag are always written.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Complementos.CartaPorte31
{
    /// <summary>
    /// Enum values are written as their member names, since no XmlEnum attribute renames them, so
    /// Sí goes out with its accent. Reading accepts only the exact texts Sí and No, and any other
    /// text makes Deserialize throw. When never assigned, a property of this type holds Sí, the
    /// member with value 0.
    /// </summary>
    public enum CartaPorteTranspInternac
    {
        Sí,
        No
    }

    /// <summary>
    /// Origen is the zero member and so the default; TipoUbicacion has no Specified partner, so
    /// every Ubicacion writes it.
    /// </summary>
    public enum CartaPorteUbicacionTipoUbicacion
    {
        Origen,
        Destino
    }

    /// <summary>
    /// MaterialPeligroso of this type reaches the XML only when MaterialPeligrosoSpecified is true.
    /// </summary>
    public enum CartaPorteMercanciasMercanciaMaterialPeligroso
    {
        Sí,
        No
    }

    /// <summary>
    /// Used by EntradaSalidaMerc, which is paired with EntradaSalidaMercSpecified and so is
    /// optional in the output.
    /// </summary>
    public enum CartaPorteEntradaSalidaMerc
    {
        Entrada,
        Salida
    }

    /// <summary>
    /// Names are written verbatim, for example Autotransporte; the matching property is emitted
    /// only when NavegacionTraficoSpecified is set, and when unset it holds Altura.
    /// </summary>
    public enum CartaPorteUbicacionNavegacionTrafico
    {
        Altura,
        Autotransporte,
        Cabotaje
    }

    /// <summary>
    /// Top of the graph: its attributes describe the whole transfer, and its element properties
    /// carry the stops, customs regimes, goods and transport figures. Those child elements are
    /// written in the order they are declared here.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorte
    {
        /// <summary>
        /// A null string is left out of the output, so leaving Version or IdCCP unset drops the
        /// attribute instead of writing it empty.
        /// </summary>
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string IdCCP { get; set; }
        /// <summary>
        /// No Specified partner, so this attribute is written on every serialization, as Sí when
        /// never assigned.
        /// </summary>
        [XmlAttribute] public CartaPorteTranspInternac TranspInternac { get; set; }
        [XmlAttribute] public CartaPorteEntradaSalidaMerc EntradaSalidaMerc { get; set; }
        /// <summary>
        /// XmlSerializer pairs a bool named after a property plus Specified with that property.
        /// When false, EntradaSalidaMerc is left out on writing, and reading sets the flag true
        /// only when the attribute is present. Assigning the enum alone does not emit it.
        /// </summary>
        [XmlIgnore] public bool EntradaSalidaMercSpecified { get; set; }
        [XmlAttribute] public string PaisOrigenDestino { get; set; }
        [XmlAttribute] public string ViaEntradaSalida { get; set; }
        /// <summary>
        /// Decimals are written with invariant formatting, so 125.50m goes out as 125.50, with a
        /// period and its scale kept, whatever the thread culture.
        /// </summary>
        [XmlAttribute] public decimal TotalDistRec { get; set; }
        /// <summary>
        /// Same pairing for TotalDistRec: with the flag false the distance is dropped even if it is
        /// nonzero, and after reading a document without it the value stays 0.
        /// </summary>
        [XmlIgnore] public bool TotalDistRecSpecified { get; set; }
        /// <summary>
        /// XmlElement on an array writes each item as its own Ubicaciones element directly under
        /// CartaPorte, with no wrapping element. A null or empty array writes none, and reading
        /// gathers every Ubicaciones element found into the array.
        /// </summary>
        [XmlElement] public CartaPorteUbicacion[] Ubicaciones { get; set; }
        [XmlElement] public CartaPorteRegimenAduaneroCCP[] RegimenesAduaneros { get; set; }
        /// <summary>
        /// A single object becomes one Mercancias child element; null omits it.
        /// </summary>
        [XmlElement] public CartaPorteMercancias Mercancias { get; set; }
        [XmlElement] public CartaPorteTiposFigura[] FiguraTransporte { get; set; }
        /// <summary>
        /// A plain bool without a Specified flag is always written, as false when unset.
        /// </summary>
        [XmlAttribute] public bool RegistroISTMO { get; set; }
        [XmlAttribute] public string UbicacionPoloOrigen { get; set; }
        [XmlAttribute] public string UbicacionPoloDestino { get; set; }
    }

    /// <summary>
    /// One stop, serialized once per item of CartaPorte.Ubicaciones.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteUbicacion
    {
        [XmlAttribute] public CartaPorteUbicacionTipoUbicacion TipoUbicacion { get; set; }
        [XmlAttribute] public string IDUbicacion { get; set; }
        [XmlAttribute] public string RFCRemitenteDestinatario { get; set; }
        [XmlAttribute] public string NombreRemitenteDestinatario { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumEstacion { get; set; }
        [XmlAttribute] public string NombreEstacion { get; set; }
        [XmlAttribute] public CartaPorteUbicacionNavegacionTrafico NavegacionTrafico { get; set; }
        /// <summary>
        /// NavegacionTrafico reaches the XML only when this is true; otherwise its value is ignored
        /// on writing.
        /// </summary>
        [XmlIgnore] public bool NavegacionTraficoSpecified { get; set; }
        /// <summary>
        /// Kept as a string, so the caller's text is written unchanged; no date parsing or
        /// formatting happens here.
        /// </summary>
        [XmlAttribute] public string FechaHoraSalidaLlegada { get; set; }
        [XmlAttribute] public string TipoEstacion { get; set; }
        [XmlAttribute] public decimal DistanciaRecorrida { get; set; }
        /// <summary>
        /// Gates DistanciaRecorrida like the other flags: a stop with this false writes no distance
        /// even when the decimal holds one.
        /// </summary>
        [XmlIgnore] public bool DistanciaRecorridaSpecified { get; set; }
        /// <summary>
        /// Written as a nested Domicilio element. Its class has the same fields as
        /// CartaPorteTiposFiguraDomicilio but is a separate type, so values must be copied field by
        /// field between them.
        /// </summary>
        [XmlElement] public CartaPorteUbicacionDomicilio Domicilio { get; set; }
    }

    /// <summary>
    /// Goods block: totals as attributes, then the individual goods and whichever transport-mode
    /// objects the caller fills. A null mode object is simply absent from the XML.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercancias
    {
        /// <summary>
        /// PesoBrutoTotal, NumTotalMercancias and CargoPorTasacion have no flags, so they are
        /// written even at 0.
        /// </summary>
        [XmlAttribute] public decimal PesoBrutoTotal { get; set; }
        [XmlAttribute] public string UnidadPeso { get; set; }
        [XmlAttribute] public decimal PesoNetoTotal { get; set; }
        [XmlAttribute] public int NumTotalMercancias { get; set; }
        [XmlAttribute] public decimal CargoPorTasacion { get; set; }
        /// <summary>
        /// Written as true or false on every serialization.
        /// </summary>
        [XmlAttribute] public bool LogisticaInversaRecoleccionDevolucion { get; set; }
        /// <summary>
        /// Matched to PesoNetoTotal by name, not by position, so its place after the other
        /// properties does not matter; with it false the net total is omitted.
        /// </summary>
        [XmlIgnore] public bool PesoNetoTotalSpecified { get; set; }
        [XmlElement] public CartaPorteMercanciasMercancia[] Mercancia { get; set; }
        [XmlElement] public CartaPorteMercanciasAutotransporte Autotransporte { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteAereo TransporteAereo { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviario TransporteFerroviario { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteMaritimo TransporteMaritimo { get; set; }
    }

    /// <summary>
    /// One goods line, emitted once per item of Mercancias.Mercancia. Each of its many string
    /// attributes appears only when it is non-null.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasMercancia
    {
        [XmlAttribute] public string BienesTransp { get; set; }
        [XmlAttribute] public string ClaveSTCC { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        /// <summary>
        /// Cantidad, PesoEnKg and ValorMercancia lack flags and always appear, as 0 when unset.
        /// </summary>
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Dimensiones { get; set; }
        [XmlAttribute] public CartaPorteMercanciasMercanciaMaterialPeligroso MaterialPeligroso { get; set; }
        /// <summary>
        /// Gates MaterialPeligroso only. CveMaterialPeligroso, being a string, is written whenever
        /// it is non-null, whatever this flag holds.
        /// </summary>
        [XmlIgnore] public bool MaterialPeligrosoSpecified { get; set; }
        [XmlAttribute] public string CveMaterialPeligroso { get; set; }
        [XmlAttribute] public string Embalaje { get; set; }
        [XmlAttribute] public string DescripEmbalaje { get; set; }
        [XmlAttribute] public decimal PesoEnKg { get; set; }
        [XmlAttribute] public decimal ValorMercancia { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public string FraccionArancelaria { get; set; }
        [XmlAttribute] public string UUIDComercioExt { get; set; }
        [XmlAttribute] public string SectorCOFEPRIS { get; set; }
        [XmlAttribute] public string NombreIngredienteActivo { get; set; }
        [XmlAttribute] public string NomQuimico { get; set; }
        [XmlAttribute] public string DenominacionGenericaProd { get; set; }
        [XmlAttribute] public string DenominacionDistintivaProd { get; set; }
        [XmlAttribute] public string Fabricante { get; set; }
        /// <summary>
        /// Stored as text like the other date fields, and written exactly as assigned.
        /// </summary>
        [XmlAttribute] public string FechaCaducidad { get; set; }
        [XmlAttribute] public string LoteMedicamento { get; set; }
        [XmlAttribute] public string FormaFarmaceutica { get; set; }
        [XmlAttribute] public string CondicionesEspTransp { get; set; }
        [XmlAttribute] public string RegistroSanitarioFolioAutorizacion { get; set; }
        [XmlAttribute] public string PermisoImportacion { get; set; }
        [XmlAttribute] public string FolioImpoVUCEM { get; set; }
        [XmlAttribute] public string NumCAS { get; set; }
        [XmlAttribute] public string RazonSocialEmpImp { get; set; }
        [XmlAttribute] public string NumRegSanPlagCOFEPRIS { get; set; }
        [XmlAttribute] public string DatosFabricante { get; set; }
        [XmlAttribute] public string DatosFormulador { get; set; }
        [XmlAttribute] public string DatosMaquilador { get; set; }
        [XmlAttribute] public string UsoAutorizado { get; set; }
        [XmlAttribute] public string TipoMateria { get; set; }
        [XmlAttribute] public string DescripcionMateria { get; set; }
        /// <summary>
        /// Each of these arrays repeats its element name once per item under the goods line;
        /// DetalleMercancia is a single optional child.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasMercanciaDocumentacionAduanera[] DocumentacionAduanera { get; set; }
        [XmlElement] public CartaPorteMercanciasMercanciaGuiasIdentificacion[] GuiasIdentificacion { get; set; }
        [XmlElement] public CartaPorteMercanciasMercanciaCantidadTransporta[] CantidadTransporta { get; set; }
        [XmlElement] public CartaPorteMercanciasMercanciaDetalleMercancia DetalleMercancia { get; set; }
    }

    /// <summary>
    /// A party taking part in the transport, with one element per item of
    /// CartaPorte.FiguraTransporte, plus its own address and list of transport parts.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteTiposFigura
    {
        [XmlAttribute] public string TipoFigura { get; set; }
        [XmlAttribute] public string RFCFigura { get; set; }
        [XmlAttribute] public string NumLicencia { get; set; }
        [XmlAttribute] public string NombreFigura { get; set; }
        [XmlAttribute] public string NumRegIdTribFigura { get; set; }
        [XmlAttribute] public string ResidenciaFiscalFigura { get; set; }
        [XmlElement] public CartaPorteTiposFiguraDomicilio Domicilio { get; set; }
        /// <summary>
        /// Each PartesTransporte item holds a single attribute and becomes its own element.
        /// </summary>
        [XmlElement] public CartaPorteTiposFiguraPartesTransporte[] PartesTransporte { get; set; }
    }

    /// <summary>
    /// Wraps one RegimenAduanero attribute so that several regimes can repeat as RegimenesAduaneros
    /// elements.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteRegimenAduaneroCCP
    {
        [XmlAttribute] public string RegimenAduanero { get; set; }
    }

    /// <summary>
    /// Address made only of string attributes, so any field left null disappears from the output.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteUbicacionDomicilio
    {
        [XmlAttribute] public string Calle { get; set; }
        [XmlAttribute] public string NumeroExterior { get; set; }
        [XmlAttribute] public string NumeroInterior { get; set; }
        [XmlAttribute] public string Colonia { get; set; }
        [XmlAttribute] public string Localidad { get; set; }
        [XmlAttribute] public string Referencia { get; set; }
        [XmlAttribute] public string Municipio { get; set; }
        [XmlAttribute] public string Estado { get; set; }
        [XmlAttribute] public string Pais { get; set; }
        [XmlAttribute] public string CodigoPostal { get; set; }
    }

    /// <summary>
    /// One customs document reference, repeated per DocumentacionAduanera item.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasMercanciaDocumentacionAduanera
    {
        [XmlAttribute] public string TipoDocumento { get; set; }
        [XmlAttribute] public string NumPedimento { get; set; }
        [XmlAttribute] public string IdentDocAduanero { get; set; }
        [XmlAttribute] public string RFCImpo { get; set; }
    }

    /// <summary>
    /// PesoGuiaIdentificacion has no flag and is always written; the two strings appear only when
    /// set.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasMercanciaGuiasIdentificacion
    {
        [XmlAttribute] public string NumeroGuiaIdentificacion { get; set; }
        [XmlAttribute] public string DescripGuiaIdentificacion { get; set; }
        [XmlAttribute] public decimal PesoGuiaIdentificacion { get; set; }
    }

    /// <summary>
    /// IDOrigen and IDDestino are plain strings; nothing in these classes ties them to IDUbicacion
    /// values.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasMercanciaCantidadTransporta
    {
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string IDOrigen { get; set; }
        [XmlAttribute] public string IDDestino { get; set; }
        [XmlAttribute] public string CvesTransporte { get; set; }
    }

    /// <summary>
    /// PesoBruto, PesoNeto and PesoTara are always written; only NumPiezas is optional, through
    /// NumPiezasSpecified.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasMercanciaDetalleMercancia
    {
        [XmlAttribute] public string UnidadPesoMerc { get; set; }
        [XmlAttribute] public decimal PesoBruto { get; set; }
        [XmlAttribute] public decimal PesoNeto { get; set; }
        [XmlAttribute] public decimal PesoTara { get; set; }
        [XmlAttribute] public decimal NumPiezas { get; set; }
        [XmlIgnore] public bool NumPiezasSpecified { get; set; }
    }

    /// <summary>
    /// Road transport: permit attributes plus vehicle, insurance and trailer child elements.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasAutotransporte
    {
        [XmlAttribute] public string PermSCT { get; set; }
        [XmlAttribute] public string NumPermisoSCT { get; set; }
        [XmlElement] public CartaPorteMercanciasAutotransporteIdentificacionVehicular IdentificacionVehicular { get; set; }
        [XmlElement] public CartaPorteMercanciasAutotransporteSeguros Seguros { get; set; }
        /// <summary>
        /// Each trailer is its own Remolques element; a null array leaves trailers out.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasAutotransporteRemolque[] Remolques { get; set; }
    }

    /// <summary>
    /// Air transport data carried entirely as string attributes, each dropped when null.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteAereo
    {
        [XmlAttribute] public string PermSCT { get; set; }
        [XmlAttribute] public string NumPermisoSCT { get; set; }
        [XmlAttribute] public string MatriculaAeronave { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlAttribute] public string NumeroGuia { get; set; }
        [XmlAttribute] public string LugarContrato { get; set; }
        [XmlAttribute] public string CodigoTransportista { get; set; }
        [XmlAttribute] public string RFCEmbarcador { get; set; }
        [XmlAttribute] public string NumRegIdTribEmbarc { get; set; }
        [XmlAttribute] public string ResidenciaFiscalEmbarc { get; set; }
        [XmlAttribute] public string NombreEmbarcador { get; set; }
    }

    /// <summary>
    /// Rail transport: service and insurance strings plus repeated Carro and DerechosDePaso
    /// elements.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteFerroviario
    {
        [XmlAttribute] public string TipoDeServicio { get; set; }
        [XmlAttribute] public string TipoDeTrafico { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioCarro[] Carro { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioDerechosDePaso[] DerechosDePaso { get; set; }
    }

    /// <summary>
    /// Sea transport. Four of its numeric fields have Specified flags; UnidadesDeArqBruto and
    /// Puntal do not and are always written.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteMaritimo
    {
        [XmlAttribute] public string PermSCT { get; set; }
        [XmlAttribute] public string NumPermisoSCT { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlAttribute] public string TipoEmbarcacion { get; set; }
        [XmlAttribute] public string Matricula { get; set; }
        [XmlAttribute] public string NumeroOMI { get; set; }
        /// <summary>
        /// Written only with AnioEmbarcacionSpecified true, so an unset year never appears as 0.
        /// </summary>
        [XmlAttribute] public int AnioEmbarcacion { get; set; }
        [XmlAttribute] public string NombreEmbarc { get; set; }
        [XmlAttribute] public string NacionalidadEmbarc { get; set; }
        [XmlAttribute] public decimal UnidadesDeArqBruto { get; set; }
        [XmlAttribute] public string TipoCarga { get; set; }
        [XmlAttribute] public decimal Eslora { get; set; }
        [XmlAttribute] public decimal Manga { get; set; }
        [XmlAttribute] public decimal Calado { get; set; }
        [XmlAttribute] public string LineaNaviera { get; set; }
        [XmlAttribute] public string NombreAgenteNaviero { get; set; }
        [XmlAttribute] public string NumAutorizacionNaviero { get; set; }
        [XmlAttribute] public string NumViaje { get; set; }
        [XmlAttribute] public string NumConocEmbarc { get; set; }
        [XmlAttribute] public decimal Puntal { get; set; }
        [XmlAttribute] public string PermisoTempNavegacion { get; set; }
        /// <summary>
        /// These four flags are matched to AnioEmbarcacion, Calado, Eslora and Manga by name; each
        /// must be set for its value to be written.
        /// </summary>
        [XmlIgnore] public bool AnioEmbarcacionSpecified { get; set; }
        [XmlIgnore] public bool CaladoSpecified { get; set; }
        [XmlIgnore] public bool EsloraSpecified { get; set; }
        [XmlIgnore] public bool MangaSpecified { get; set; }
        /// <summary>
        /// Containers repeat as Contenedor elements under the maritime element.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasTransporteMaritimoContenedor[] Contenedor { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteTiposFiguraDomicilio
    {
        [XmlAttribute] public string Calle { get; set; }
        [XmlAttribute] public string NumeroExterior { get; set; }
        [XmlAttribute] public string NumeroInterior { get; set; }
        [XmlAttribute] public string Colonia { get; set; }
        [XmlAttribute] public string Localidad { get; set; }
        [XmlAttribute] public string Referencia { get; set; }
        [XmlAttribute] public string Municipio { get; set; }
        [XmlAttribute] public string Estado { get; set; }
        [XmlAttribute] public string Pais { get; set; }
        [XmlAttribute] public string CodigoPostal { get; set; }
    }

    /// <summary>
    /// Holds one ParteTransporte string per repeated PartesTransporte element.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteTiposFiguraPartesTransporte
    {
        [XmlAttribute] public string ParteTransporte { get; set; }
    }

    /// <summary>
    /// AnioModeloVM and PesoBrutoVehicular have no flags, so a vehicle object always carries both,
    /// as 0 if never set.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasAutotransporteIdentificacionVehicular
    {
        [XmlAttribute] public string ConfigVehicular { get; set; }
        [XmlAttribute] public string PlacaVM { get; set; }
        [XmlAttribute] public int AnioModeloVM { get; set; }
        [XmlAttribute] public decimal PesoBrutoVehicular { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasAutotransporteSeguros
    {
        [XmlAttribute] public string AseguraRespCivil { get; set; }
        [XmlAttribute] public string PolizaRespCivil { get; set; }
        [XmlAttribute] public string AseguraMedAmbiente { get; set; }
        [XmlAttribute] public string PolizaMedAmbiente { get; set; }
        [XmlAttribute] public string AseguraCarga { get; set; }
        [XmlAttribute] public string PolizaCarga { get; set; }
        /// <summary>
        /// PrimaSeguro is always written, as 0 when unset, while the insurer and policy strings
        /// appear only when assigned.
        /// </summary>
        [XmlAttribute] public decimal PrimaSeguro { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasAutotransporteRemolque
    {
        [XmlAttribute] public string SubTipoRem { get; set; }
        [XmlAttribute] public string Placa { get; set; }
    }

    /// <summary>
    /// One rail car, repeated per Carro item; ToneladasNetasCarro is always written.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteFerroviarioCarro
    {
        [XmlAttribute] public string TipoCarro { get; set; }
        [XmlAttribute] public string MatriculaCarro { get; set; }
        [XmlAttribute] public string GuiaCarro { get; set; }
        [XmlAttribute] public decimal ToneladasNetasCarro { get; set; }
        /// <summary>
        /// Rail containers use their own class, distinct from the maritime type that shares the
        /// Contenedor element name.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioCarroContenedor[] Contenedor { get; set; }
    }

    /// <summary>
    /// One trackage right; KilometrajePagado is always written.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
    {
        [XmlAttribute] public string TipoDerechoDePaso { get; set; }
        [XmlAttribute] public decimal KilometrajePagado { get; set; }
    }

    /// <summary>
    /// Attribute and element properties are mixed here, but XmlSerializer writes every attribute on
    /// the start tag and RemolquesCCP as child elements, regardless of declaration position.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteMaritimoContenedor
    {
        [XmlAttribute] public string MatriculaContenedor { get; set; }
        [XmlAttribute] public string TipoContenedor { get; set; }
        [XmlAttribute] public string NumPrecinto { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteMaritimoRemolqueCCP[] RemolquesCCP { get; set; }
        [XmlAttribute] public string IdCCPRelacionado { get; set; }
        [XmlAttribute] public string PlacaVMCCP { get; set; }
        [XmlAttribute] public string FechaCertificacionCCP { get; set; }
    }

    /// <summary>
    /// Both weights are decimals without flags, so they always appear, as 0 when unset.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteFerroviarioCarroContenedor
    {
        [XmlAttribute] public string TipoContenedor { get; set; }
        [XmlAttribute] public decimal PesoContenedorVacio { get; set; }
        [XmlAttribute] public decimal PesoNetoMercancia { get; set; }
        [XmlAttribute] public string MatriculaContenedor { get; set; }
        [XmlAttribute] public string NumPrecinto { get; set; }
    }

    /// <summary>
    /// A trailer entry inside a maritime container, repeated per RemolquesCCP item; both attributes
    /// are strings and are omitted when null.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte31")]
    public class CartaPorteMercanciasTransporteMaritimoRemolqueCCP
    {
        [XmlAttribute] public string SubTipoRemCCP { get; set; }
        [XmlAttribute] public string PlacaCCP { get; set; }
    }
}
