/*
 * Client for a SOAP service that lists, accepts and rejects pending cancellation requests for a
 * receiver, queries the status of one document, and lists the documents related to one identifier.
 * The operations come in six pairs, and the second of each pair differs only by a Test prefix in
 * the operation name and SOAP action. Identifiers are plain strings here, not Guids, so no format
 * check happens before sending. The accept, reject and related-document calls take a base64
 * certificate and its password, while the two query calls take only credentials and identifying
 * values. Replies are mapped onto the response classes below by element name.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIInvoiceOneConsultaSat
{
    [WebServiceBinding(Name = "ConsultaSatSoap", Namespace = "http://tempuri.org/")]
    public class ConsultaSat : SoapHttpClientProtocol
    {
        public ConsultaSat() { Url = CFDLib.PacEndpoints.Url("CFDIInvoiceOneConsultaSat.ConsultaSat"); }

        /// <summary>
        /// The uuids string array is written as a repeated element list. Outcomes for individual
        /// identifiers come back in the reply's Folios array, so the caller inspects each entry
        /// instead of waiting for an exception.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/AceptaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelacionesPendientes AceptaCancelacionesPendientes(string usuario, string contrasena, string rfcReceptor, string[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("AceptaCancelacionesPendientes", new object[] { usuario, contrasena, rfcReceptor, uuids, pfxBase64, pfxPassword }); return (RespuestaCancelacionesPendientes)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestAceptaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelacionesPendientes TestAceptaCancelacionesPendientes(string usuario, string contrasena, string rfcReceptor, string[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("TestAceptaCancelacionesPendientes", new object[] { usuario, contrasena, rfcReceptor, uuids, pfxBase64, pfxPassword }); return (RespuestaCancelacionesPendientes)r[0]; }
        /// <summary>
        /// Takes exactly the same arguments as AceptaCancelacionesPendientes; only the operation
        /// name differs, so calling the wrong one by mistake compiles and sends the opposite
        /// decision.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/RechazaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelacionesPendientes RechazaCancelacionesPendientes(string usuario, string contrasena, string rfcReceptor, string[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("RechazaCancelacionesPendientes", new object[] { usuario, contrasena, rfcReceptor, uuids, pfxBase64, pfxPassword }); return (RespuestaCancelacionesPendientes)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestRechazaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaCancelacionesPendientes TestRechazaCancelacionesPendientes(string usuario, string contrasena, string rfcReceptor, string[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("TestRechazaCancelacionesPendientes", new object[] { usuario, contrasena, rfcReceptor, uuids, pfxBase64, pfxPassword }); return (RespuestaCancelacionesPendientes)r[0]; }
        /// <summary>
        /// Takes only credentials and the rfc value; the reply is just an array of identifier
        /// strings.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/ConsultaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaConsultaCancelacionesPendientes ConsultaCancelacionesPendientes(string usuario, string contrasena, string rfc) { object[] r = Invoke("ConsultaCancelacionesPendientes", new object[] { usuario, contrasena, rfc }); return (RespuestaConsultaCancelacionesPendientes)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestConsultaCancelacionesPendientes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaConsultaCancelacionesPendientes TestConsultaCancelacionesPendientes(string usuario, string contrasena, string rfc) { object[] r = Invoke("TestConsultaCancelacionesPendientes", new object[] { usuario, contrasena, rfc }); return (RespuestaConsultaCancelacionesPendientes)r[0]; }
        /// <summary>
        /// total is sent as text exactly as the caller formats it, so 1160.00 and 1160 reach the
        /// service as different strings; nothing here normalizes the number.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/ConsultaCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaConsultaCFDI ConsultaCFDI(string usuario, string contrasena, string uuid, string rfcEmisor, string rfcReceptor, string total) { object[] r = Invoke("ConsultaCFDI", new object[] { usuario, contrasena, uuid, rfcEmisor, rfcReceptor, total }); return (RespuestaConsultaCFDI)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestConsultaCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaConsultaCFDI TestConsultaCFDI(string usuario, string contrasena, string uuid, string rfcEmisor, string rfcReceptor, string total) { object[] r = Invoke("TestConsultaCFDI", new object[] { usuario, contrasena, uuid, rfcEmisor, rfcReceptor, total }); return (RespuestaConsultaCFDI)r[0]; }
        /// <summary>
        /// Parents and children of the identifier come back together in one reply object; the
        /// Emisor variant below takes the same arguments and differs only in operation name.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/ListaCFDIRelacionados", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaListaCFDIRelacionados ListaCFDIRelacionados(string usuario, string contrasena, string uuid, string rfc, string pfxBase64, string pfxPassword) { object[] r = Invoke("ListaCFDIRelacionados", new object[] { usuario, contrasena, uuid, rfc, pfxBase64, pfxPassword }); return (RespuestaListaCFDIRelacionados)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/ListaCFDIRelacionadosEmisor", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaListaCFDIRelacionados ListaCFDIRelacionadosEmisor(string usuario, string contrasena, string uuid, string rfc, string pfxBase64, string pfxPassword) { object[] r = Invoke("ListaCFDIRelacionadosEmisor", new object[] { usuario, contrasena, uuid, rfc, pfxBase64, pfxPassword }); return (RespuestaListaCFDIRelacionados)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/TestListaCFDIRelacionados", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaListaCFDIRelacionados TestListaCFDIRelacionados(string usuario, string contrasena, string uuid, string rfc, string pfxBase64, string pfxPassword) { object[] r = Invoke("TestListaCFDIRelacionados", new object[] { usuario, contrasena, uuid, rfc, pfxBase64, pfxPassword }); return (RespuestaListaCFDIRelacionados)r[0]; }
        /// <summary>
        /// Test counterpart of ListaCFDIRelacionadosEmisor, with identical arguments and reply
        /// type.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/TestListaCFDIRelacionadosEmisor", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RespuestaListaCFDIRelacionados TestListaCFDIRelacionadosEmisor(string usuario, string contrasena, string uuid, string rfc, string pfxBase64, string pfxPassword) { object[] r = Invoke("TestListaCFDIRelacionadosEmisor", new object[] { usuario, contrasena, uuid, rfc, pfxBase64, pfxPassword }); return (RespuestaListaCFDIRelacionados)r[0]; }
    }

    /// <summary>
    /// Reply shared by the accept and reject operations and their Test counterparts.
    /// </summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaCancelacionesPendientes
    {
        /// <summary>
        /// Deserialized from xs:dateTime text; DateTime is not nullable, so a missing element
        /// leaves DateTime.MinValue.
        /// </summary>
        public DateTime Fecha { get; set; }
        /// <summary>
        /// Kept as text, so checks against expected codes are string comparisons.
        /// </summary>
        public string CodEstatus { get; set; }
        /// <summary>
        /// Null when the reply carries no Folios element.
        /// </summary>
        public ProcesarRespuestaFolio[] Folios { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class ProcesarRespuestaFolio
    {
        public string UUID { get; set; }
        /// <summary>
        /// Free-text answer for the matching UUID, kept without interpretation.
        /// </summary>
        public string Respuesta { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaConsultaCancelacionesPendientes
    {
        /// <summary>
        /// Despite the singular name, this holds an array of identifiers; it can be null when the
        /// element is absent, so check it before iterating.
        /// </summary>
        public string[] UUID { get; set; }
    }

    /// <summary>
    /// All four fields are strings, so status and cancellability values are compared as text by
    /// callers.
    /// </summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaConsultaCFDI
    {
        public string CodigoEstatus { get; set; }
        public string Estado { get; set; }
        /// <summary>
        /// Text rather than bool; the serializer does not interpret its value.
        /// </summary>
        public string EsCancelable { get; set; }
        public string EstatusCancelacion { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaListaCFDIRelacionados
    {
        public string Resultado { get; set; }
        /// <summary>
        /// Either list can be null when the reply omits it; each entry carries the identifier and
        /// both party values.
        /// </summary>
        public RespuestaListaCFDIRelacionadosUUID[] UuidsRelacionadosPadres { get; set; }
        public RespuestaListaCFDIRelacionadosUUID[] UuidsRelacionadosHijos { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RespuestaListaCFDIRelacionadosUUID
    {
        /// <summary>
        /// A string rather than a Guid, unlike the identifiers in the cancellation replies of
        /// CFDLib.CFDIInvoiceOne.
        /// </summary>
        public string UUID { get; set; }
        public string RFCEmisor { get; set; }
        public string RFCReceptor { get; set; }
    }
}
