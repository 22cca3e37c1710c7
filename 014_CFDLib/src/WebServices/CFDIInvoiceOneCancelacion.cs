/*
 * Client for a single-identifier cancellation call that sends every value as a string, including
 * the total, identifier, reason and substitution folio, together with a base64 certificate and its
 * password. Both operations share the same ten parameters and reply type and differ only in the
 * operation name sent. The reply holds an acknowledgment XML and a list of per-identifier states
 * as free text.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIInvoiceOneCancelacion
{
    [WebServiceBinding(Name = "CancelacionSoap", Namespace = "http://tempuri.org/")]
    public class Cancelacion : SoapHttpClientProtocol
    {
        public Cancelacion() { Url = CFDLib.PacEndpoints.Url("CFDIInvoiceOneCancelacion.Cancelacion"); }

        /// <summary>
        /// Invoke pairs the array values with parameters by position, so this array's order has to
        /// match the signature; with ten strings, a swapped pair still compiles and is sent as
        /// given.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/CancelaCFDIConsultaSAT", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelaCFDI CancelaCFDIConsultaSAT(string usuario, string contrasena, string rfcEmisor, string rfcReceptor, string total, string uuid, string motivo, string folioSustitucion, string pfxBase64, string pfxPassword) { object[] r = Invoke("CancelaCFDIConsultaSAT", new object[] { usuario, contrasena, rfcEmisor, rfcReceptor, total, uuid, motivo, folioSustitucion, pfxBase64, pfxPassword }); return (RespuestaCancelaCFDI)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestCancelaCFDIConsultaSAT", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelaCFDI TestCancelaCFDIConsultaSAT(string usuario, string contrasena, string rfcEmisor, string rfcReceptor, string total, string uuid, string motivo, string folioSustitucion, string pfxBase64, string pfxPassword) { object[] r = Invoke("TestCancelaCFDIConsultaSAT", new object[] { usuario, contrasena, rfcEmisor, rfcReceptor, total, uuid, motivo, folioSustitucion, pfxBase64, pfxPassword }); return (RespuestaCancelaCFDI)r[0]; }
    }

    /// <summary>
    /// Serializable record that pairs an identifier with a reason and an optional substitution
    /// folio; the nullable Guid lets the folio be absent.
    /// </summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public class UUIDaCancelar
    {
        public Guid UUID { get; set; }
        public string MotivoCancelacion { get; set; }
        public Guid? FolioSustitucion { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaCancelaCFDI
    {
        public string AcuseXML { get; set; }
        /// <summary>
        /// Null when the reply contains no Folios element.
        /// </summary>
        public RespuestaCancelaCFDIFolio[] Folios { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaCancelaCFDIFolio
    {
        public Guid UUID { get; set; }
        /// <summary>
        /// Plain text rather than an enum, so whatever state the service returns is kept as given.
        /// </summary>
        public string Estado { get; set; }
    }

    /// <summary>
    /// Separate from the same-named enum in CFDLib.CFDIInvoiceOne; the two are distinct types.
    /// </summary>
    public enum EnumCancelado { Cancelado, NoCancelado, PreviamenteCancelado, NoEncontrado }
}
