/*
 * Exposes the same operations and reply shapes as the client in CFDLib.CFDIInvoiceOne, declared
 * again in a namespace of its own and pointed at the address under its own settings key. Every
 * reply class and the enum are redeclared here, so results from this client cannot be assigned to
 * the other client's types, and code that handles both has to map between them. The operation
 * names and SOAP actions are identical to the other client's, so only the configured address
 * decides which service answers.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIInvoiceOneTest
{
    [WebServiceBinding(Name = "TimbreCFDISoap", Namespace = "http://tempuri.org/")]
    public class TimbreCFDI : SoapHttpClientProtocol
    {
        /// <summary>
        /// The key differs from the other client's only in its prefix, so the two clients can be
        /// set to different addresses.
        /// </summary>
        public TimbreCFDI() { Url = CFDLib.PacEndpoints.Url("CFDIInvoiceOneTest.TimbreCFDI"); }

        /// <summary>
        /// Sends the XML text as a string element; the reply's Xml property is null if the reply
        /// omits it.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/ObtenerCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOAcuseTimbradoCfdi ObtenerCFDI(string usuario, string contrasena, string xml) { object[] r = Invoke("ObtenerCFDI", new object[] { usuario, contrasena, xml }); return (IOAcuseTimbradoCfdi)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/ObtenerCFDIPrueba", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOAcuseTimbradoCfdi ObtenerCFDIPrueba(string usuario, string contrasena, string xml) { object[] r = Invoke("ObtenerCFDIPrueba", new object[] { usuario, contrasena, xml }); return (IOAcuseTimbradoCfdi)r[0]; }
        /// <summary>
        /// Guids are written in hyphenated text form, so string identifiers must be converted
        /// before the call.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/cancelaCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOAcuseCancelacion cancelaCFDI(string usuario, string contrasena, string rfcEmisor, Guid[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("cancelaCFDI", new object[] { usuario, contrasena, rfcEmisor, uuids, pfxBase64, pfxPassword }); return (IOAcuseCancelacion)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/cancelaCFDIPruebas", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOAcuseCancelacion cancelaCFDIPruebas(string usuario, string contrasena, string rfcEmisor, Guid[] uuids, string pfxBase64, string pfxPassword) { object[] r = Invoke("cancelaCFDIPruebas", new object[] { usuario, contrasena, rfcEmisor, uuids, pfxBase64, pfxPassword }); return (IOAcuseCancelacion)r[0]; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class IOAcuseTimbradoCfdi
    {
        public string Xml { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class IOAcuseCancelacion
    {
        public string XmlAcuse { get; set; }
        /// <summary>
        /// Null when the reply has no such element.
        /// </summary>
        public IOComprobanteCancelado[] ComprobantesCancelado { get; set; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class IOComprobanteCancelado
    {
        public Guid UUID { get; set; }
        /// <summary>
        /// An unknown name in the reply makes deserialization throw, and a missing element leaves
        /// Cancelado, the first member.
        /// </summary>
        public EnumCancelado Cancelado { get; set; }
    }

    /// <summary>
    /// Matched by member name in XML; renaming a member changes what is accepted.
    /// </summary>
    public enum EnumCancelado { Cancelado, NoCancelado, PreviamenteCancelado, NoEncontrado }
}
