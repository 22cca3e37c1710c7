/*
 * Describes the carta porte complement for XmlSerializer in the CartaPorte namespace. The root
 * holds route locations, goods with the details of one or more transport modes, and the transport
 * parties, each nested class becoming a child element. Optional numeric and enum attributes use
 * XmlSerializer's Specified pattern: an XmlIgnore bool with the name plus Specified decides
 * whether the value is written, and on reading it is set to true when the attribute is present.
 * Value-type attributes without that companion are always written. Repeated children are
 * [XmlElement] arrays, written as sibling elements named after the property, with no wrapper.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Complementos.CartaPorte
{
    /// <summary>
    /// Enum members are written by name, so the text is Sí with the accent, or No. Reading any
    /// other text, such as an unaccented Si, makes XmlSerializer throw.
    /// </summary>
    public enum CartaPorteTranspInternac
    {
        Sí,
        No
    }

    /// <summary>
    /// Same Sí and No text rule. Here MaterialPeligrosoSpecified decides whether the attribute
    /// appears at all.
    /// </summary>
    public enum CartaPorteMercanciasMercanciaMaterialPeligroso
    {
        Sí,
        No
    }

    public enum CartaPorteEntradaSalidaMerc
    {
        Entrada,
        Salida
    }

    /// <summary>
    /// Origin and destination each get their own enum with identical members. Each keeps its own
    /// XML type name, and a value moves from one to the other only with a cast.
    /// </summary>
    public enum CartaPorteUbicacionOrigenNavegacionTrafico
    {
        Altura,
        Autotransporte,
        Cabotaje
    }

    public enum CartaPorteUbicacionDestinoNavegacionTrafico
    {
        Altura,
        Autotransporte,
        Cabotaje
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorte
    {
        [XmlAttribute] public string Version { get; set; }
        /// <summary>
        /// There is no Specified companion and Sí is enum member zero, so a CartaPorte created
        /// without setting this writes TranspInternac="Sí".
        /// </summary>
        [XmlAttribute] public CartaPorteTranspInternac TranspInternac { get; set; }
        /// <summary>
        /// Written only when EntradaSalidaMercSpecified is true; setting the enum alone leaves the
        /// attribute out. After reading, the flag is what shows whether the attribute was present,
        /// because an absent value and Entrada are both zero.
        /// </summary>
        [XmlAttribute] public CartaPorteEntradaSalidaMerc EntradaSalidaMerc { get; set; }
        [XmlIgnore] public bool EntradaSalidaMercSpecified { get; set; }
        [XmlAttribute] public string ViaEntradaSalida { get; set; }
        /// <summary>
        /// TotalDistRec = 120.5m writes nothing unless TotalDistRecSpecified is also true.
        /// </summary>
        [XmlAttribute] public decimal TotalDistRec { get; set; }
        [XmlIgnore] public bool TotalDistRecSpecified { get; set; }
        /// <summary>
        /// Each location becomes its own Ubicaciones element, placed side by side with no wrapper.
        /// A null array writes none, and reading builds the array with one entry per element found.
        /// </summary>
        [XmlElement] public CartaPorteUbicacion[] Ubicaciones { get; set; }
        [XmlElement] public CartaPorteMercancias Mercancias { get; set; }
        [XmlElement] public CartaPorteFiguraTransporte FiguraTransporte { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteUbicacion
    {
        /// <summary>
        /// A location may hold Origen, Destino, Domicilio or any mix of them. Nothing in these
        /// classes limits the combination.
        /// </summary>
        [XmlAttribute] public string TipoEstacion { get; set; }
        /// <summary>
        /// Written only with DistanciaRecorridaSpecified set to true.
        /// </summary>
        [XmlAttribute] public decimal DistanciaRecorrida { get; set; }
        [XmlIgnore] public bool DistanciaRecorridaSpecified { get; set; }
        [XmlElement] public CartaPorteUbicacionOrigen Origen { get; set; }
        [XmlElement] public CartaPorteUbicacionDestino Destino { get; set; }
        [XmlElement] public CartaPorteUbicacionDomicilio Domicilio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercancias
    {
        [XmlAttribute] public decimal PesoBrutoTotal { get; set; }
        [XmlAttribute] public string UnidadPeso { get; set; }
        [XmlAttribute] public decimal PesoNetoTotal { get; set; }
        /// <summary>
        /// NumTotalMercancias and CargoPorTasacion have no Specified flag, so they are always
        /// written, as 0 when unset. The two weight totals appear only when their flags are true.
        /// NumTotalMercancias is not derived from the Mercancia array's length, and nothing here
        /// keeps the two equal.
        /// </summary>
        [XmlAttribute] public int NumTotalMercancias { get; set; }
        [XmlAttribute] public decimal CargoPorTasacion { get; set; }
        [XmlIgnore] public bool PesoBrutoTotalSpecified { get; set; }
        [XmlIgnore] public bool PesoNetoTotalSpecified { get; set; }
        [XmlElement] public CartaPorteMercanciasMercancia[] Mercancia { get; set; }
        /// <summary>
        /// Each transport-mode block is an optional child element. Any of the four, several, or
        /// none may be set.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasAutotransporteFederal AutotransporteFederal { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteAereo TransporteAereo { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviario TransporteFerroviario { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteMaritimo TransporteMaritimo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasMercancia
    {
        [XmlAttribute] public string BienesTransp { get; set; }
        [XmlAttribute] public string ClaveSTCC { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        /// <summary>
        /// Written only when CantidadSpecified, declared further down, is true. The flag is paired
        /// with Cantidad by name, not by position.
        /// </summary>
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Dimensiones { get; set; }
        [XmlAttribute] public CartaPorteMercanciasMercanciaMaterialPeligroso MaterialPeligroso { get; set; }
        [XmlIgnore] public bool MaterialPeligrosoSpecified { get; set; }
        [XmlAttribute] public string CveMaterialPeligroso { get; set; }
        [XmlAttribute] public string Embalaje { get; set; }
        [XmlAttribute] public string DescripEmbalaje { get; set; }
        /// <summary>
        /// PesoEnKg and ValorMercancia have no Specified flag and are written as 0 when unset.
        /// </summary>
        [XmlAttribute] public decimal PesoEnKg { get; set; }
        [XmlAttribute] public decimal ValorMercancia { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public string FraccionArancelaria { get; set; }
        [XmlAttribute] public string UUIDComercioExt { get; set; }
        [XmlIgnore] public bool CantidadSpecified { get; set; }
        /// <summary>
        /// IDOrigen and IDDestino in these entries are plain strings. No link to the IDOrigen and
        /// IDDestino of the Ubicaciones is checked here.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasMercanciaCantidadTransporta[] CantidadTransporta { get; set; }
        [XmlElement] public CartaPorteMercanciasMercanciaDetalleMercancia DetalleMercancia { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporte
    {
        [XmlAttribute] public string CveTransporte { get; set; }
        /// <summary>
        /// A jagged array under [XmlElement]: each inner array becomes one Operadores element with
        /// its operators written inside it. Two groups of one operator each therefore produce two
        /// Operadores elements.
        /// </summary>
        [XmlElement] public CartaPorteFiguraTransporteOperadoresOperador[][] Operadores { get; set; }
        /// <summary>
        /// Propietario, Arrendatario and Notificado repeat as sibling elements named after the
        /// property, one per array entry.
        /// </summary>
        [XmlElement] public CartaPorteFiguraTransportePropietario[] Propietario { get; set; }
        [XmlElement] public CartaPorteFiguraTransporteArrendatario[] Arrendatario { get; set; }
        [XmlElement] public CartaPorteFiguraTransporteNotificado[] Notificado { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteUbicacionOrigen
    {
        [XmlAttribute] public string IDOrigen { get; set; }
        [XmlAttribute] public string RFCRemitente { get; set; }
        [XmlAttribute] public string NombreRemitente { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumEstacion { get; set; }
        [XmlAttribute] public string NombreEstacion { get; set; }
        /// <summary>
        /// Written only with NavegacionTraficoSpecified set. Altura is member zero, so an unflagged
        /// value reads back as Altura.
        /// </summary>
        [XmlAttribute] public CartaPorteUbicacionOrigenNavegacionTrafico NavegacionTrafico { get; set; }
        [XmlIgnore] public bool NavegacionTraficoSpecified { get; set; }
        /// <summary>
        /// A string rather than a DateTime, so the text is written exactly as set, with no date
        /// formatting or parsing.
        /// </summary>
        [XmlAttribute] public string FechaHoraSalida { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteUbicacionDestino
    {
        [XmlAttribute] public string IDDestino { get; set; }
        [XmlAttribute] public string RFCDestinatario { get; set; }
        [XmlAttribute] public string NombreDestinatario { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumEstacion { get; set; }
        [XmlAttribute] public string NombreEstacion { get; set; }
        [XmlAttribute] public CartaPorteUbicacionDestinoNavegacionTrafico NavegacionTrafico { get; set; }
        [XmlIgnore] public bool NavegacionTraficoSpecified { get; set; }
        /// <summary>
        /// Like FechaHoraSalida, plain text written as set.
        /// </summary>
        [XmlAttribute] public string FechaHoraProgLlegada { get; set; }
    }

    /// <summary>
    /// This class and the four figura domicilio classes below have the same ten string attributes
    /// but are distinct types. An address object cannot be moved to another's property without
    /// copying field by field, and each null field is omitted.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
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

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasMercanciaCantidadTransporta
    {
        /// <summary>
        /// Cantidad has no Specified flag here, unlike Mercancia.Cantidad, so it is always written.
        /// </summary>
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string IDOrigen { get; set; }
        [XmlAttribute] public string IDDestino { get; set; }
        [XmlAttribute] public string CvesTransporte { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasMercanciaDetalleMercancia
    {
        [XmlAttribute] public string UnidadPeso { get; set; }
        [XmlAttribute] public decimal PesoBruto { get; set; }
        [XmlAttribute] public decimal PesoNeto { get; set; }
        [XmlAttribute] public decimal PesoTara { get; set; }
        /// <summary>
        /// Only NumPiezas is optional. UnidadPeso is omitted when null, and the three weights are
        /// always written.
        /// </summary>
        [XmlAttribute] public decimal NumPiezas { get; set; }
        [XmlIgnore] public bool NumPiezasSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasAutotransporteFederal
    {
        [XmlAttribute] public string PermSCT { get; set; }
        [XmlAttribute] public string NumPermisoSCT { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlElement] public CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular IdentificacionVehicular { get; set; }
        /// <summary>
        /// Each trailer becomes one Remolques element, side by side with the other trailers.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasAutotransporteFederalRemolque[] Remolques { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteAereo
    {
        /// <summary>
        /// All attributes here are strings, so each one is omitted when null and written verbatim
        /// otherwise.
        /// </summary>
        [XmlAttribute] public string PermSCT { get; set; }
        [XmlAttribute] public string NumPermisoSCT { get; set; }
        [XmlAttribute] public string MatriculaAeronave { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlAttribute] public string NumeroGuia { get; set; }
        [XmlAttribute] public string LugarContrato { get; set; }
        [XmlAttribute] public string RFCTransportista { get; set; }
        [XmlAttribute] public string CodigoTransportista { get; set; }
        [XmlAttribute] public string NumRegIdTribTranspor { get; set; }
        [XmlAttribute] public string ResidenciaFiscalTranspor { get; set; }
        [XmlAttribute] public string NombreTransportista { get; set; }
        [XmlAttribute] public string RFCEmbarcador { get; set; }
        [XmlAttribute] public string NumRegIdTribEmbarc { get; set; }
        [XmlAttribute] public string ResidenciaFiscalEmbarc { get; set; }
        [XmlAttribute] public string NombreEmbarcador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteFerroviario
    {
        [XmlAttribute] public string TipoDeServicio { get; set; }
        [XmlAttribute] public string NombreAseg { get; set; }
        [XmlAttribute] public string NumPolizaSeguro { get; set; }
        [XmlAttribute] public string Concesionario { get; set; }
        /// <summary>
        /// Carro and DerechosDePaso each repeat as sibling elements, one per array entry.
        /// </summary>
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioCarro[] Carro { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioDerechosDePaso[] DerechosDePaso { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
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
        /// AnioEmbarcacion, Eslora, Manga and Calado are written only when their Specified flags
        /// below are true. UnidadesDeArqBruto has no flag and is always written.
        /// </summary>
        [XmlAttribute] public int AnioEmbarcacion { get; set; }
        [XmlAttribute] public string NombreEmbarc { get; set; }
        [XmlAttribute] public string NacionalidadEmbarc { get; set; }
        [XmlAttribute] public decimal UnidadesDeArqBruto { get; set; }
        [XmlAttribute] public string TipoCarga { get; set; }
        [XmlAttribute] public string NumCertITC { get; set; }
        [XmlAttribute] public decimal Eslora { get; set; }
        [XmlAttribute] public decimal Manga { get; set; }
        [XmlAttribute] public decimal Calado { get; set; }
        [XmlAttribute] public string LineaNaviera { get; set; }
        [XmlAttribute] public string NombreAgenteNaviero { get; set; }
        [XmlAttribute] public string NumAutorizacionNaviero { get; set; }
        [XmlAttribute] public string NumViaje { get; set; }
        [XmlAttribute] public string NumConocEmbarc { get; set; }
        [XmlIgnore] public bool AnioEmbarcacionSpecified { get; set; }
        [XmlIgnore] public bool CaladoSpecified { get; set; }
        [XmlIgnore] public bool EsloraSpecified { get; set; }
        [XmlIgnore] public bool MangaSpecified { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteMaritimoContenedor[] Contenedor { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteOperadoresOperador
    {
        [XmlAttribute] public string RFCOperador { get; set; }
        [XmlAttribute] public string NumLicencia { get; set; }
        [XmlAttribute] public string NombreOperador { get; set; }
        [XmlAttribute] public string NumRegIdTribOperador { get; set; }
        [XmlAttribute] public string ResidenciaFiscalOperador { get; set; }
        [XmlElement] public CartaPorteFiguraTransporteOperadoresOperadorDomicilio Domicilio { get; set; }
        /// <summary>
        /// Length is a decimal attribute with no Specified flag, so every operator element carries
        /// Length, written as 0 when unset.
        /// </summary>
        [XmlAttribute] public decimal Length { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransportePropietario
    {
        [XmlAttribute] public string RFCPropietario { get; set; }
        [XmlAttribute] public string NombrePropietario { get; set; }
        [XmlAttribute] public string NumRegIdTribPropietario { get; set; }
        [XmlAttribute] public string ResidenciaFiscalPropietario { get; set; }
        [XmlElement] public CartaPorteFiguraTransportePropietarioDomicilio Domicilio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteArrendatario
    {
        [XmlAttribute] public string RFCArrendatario { get; set; }
        [XmlAttribute] public string NombreArrendatario { get; set; }
        [XmlAttribute] public string NumRegIdTribArrendatario { get; set; }
        [XmlAttribute] public string ResidenciaFiscalArrendatario { get; set; }
        [XmlElement] public CartaPorteFiguraTransporteArrendatarioDomicilio Domicilio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteNotificado
    {
        [XmlAttribute] public string RFCNotificado { get; set; }
        [XmlAttribute] public string NombreNotificado { get; set; }
        [XmlAttribute] public string NumRegIdTribNotificado { get; set; }
        [XmlAttribute] public string ResidenciaFiscalNotificado { get; set; }
        [XmlElement] public CartaPorteFiguraTransporteNotificadoDomicilio Domicilio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
    {
        [XmlAttribute] public string ConfigVehicular { get; set; }
        [XmlAttribute] public string PlacaVM { get; set; }
        /// <summary>
        /// An int with no Specified flag, so an unset value writes AnioModeloVM="0".
        /// </summary>
        [XmlAttribute] public int AnioModeloVM { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasAutotransporteFederalRemolque
    {
        [XmlAttribute] public string SubTipoRem { get; set; }
        [XmlAttribute] public string Placa { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteFerroviarioCarro
    {
        [XmlAttribute] public string TipoCarro { get; set; }
        [XmlAttribute] public string MatriculaCarro { get; set; }
        [XmlAttribute] public string GuiaCarro { get; set; }
        /// <summary>
        /// Always written. Each Contenedor entry becomes its own sibling element inside the Carro
        /// element.
        /// </summary>
        [XmlAttribute] public decimal ToneladasNetasCarro { get; set; }
        [XmlElement] public CartaPorteMercanciasTransporteFerroviarioCarroContenedor[] Contenedor { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
    {
        [XmlAttribute] public string TipoDerechoDePaso { get; set; }
        /// <summary>
        /// Always written, as 0 when unset.
        /// </summary>
        [XmlAttribute] public decimal KilometrajePagado { get; set; }
    }

    /// <summary>
    /// Ship containers and rail-car containers are separate classes with different attributes. One
    /// cannot stand in for the other.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteMaritimoContenedor
    {
        [XmlAttribute] public string MatriculaContenedor { get; set; }
        [XmlAttribute] public string TipoContenedor { get; set; }
        [XmlAttribute] public string NumPrecinto { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteOperadoresOperadorDomicilio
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

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransportePropietarioDomicilio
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

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteArrendatarioDomicilio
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

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteFiguraTransporteNotificadoDomicilio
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

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/CartaPorte")]
    public class CartaPorteMercanciasTransporteFerroviarioCarroContenedor
    {
        [XmlAttribute] public string TipoContenedor { get; set; }
        /// <summary>
        /// Both weights lack Specified flags and are written for every rail container, as 0 when
        /// unset.
        /// </summary>
        [XmlAttribute] public decimal PesoContenedorVacio { get; set; }
        [XmlAttribute] public decimal PesoNetoMercancia { get; set; }
    }
}
