/*
 * SOAP client for the FactureHoy test EmitirTimbrar call. It posts a user, a password, a service
 * id and the XML bytes, and returns a wsResponseBO holding the stamped XML and error fields.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDI33FactureHoyPruebas
{
    [WebServiceBinding(Name = "WsEmisionTimbrado33Soap", Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class WsEmisionTimbrado33 : SoapHttpClientProtocol
    {
        public WsEmisionTimbrado33() { Url = CFDLib.PacEndpoints.Url("CFDI33FactureHoyPruebas.WsEmisionTimbrado33"); }

        /// <summary>
        /// In wrapped style the parameter names become the request element names, so renaming
        /// usuario, contrasena or idServicio changes the XML that is sent.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.ws2.facturehoy.certus.com/EmitirTimbrar", RequestNamespace = "http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace = "http://cfdi.ws2.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO EmitirTimbrar(string usuario, string contrasena, int idServicio, byte[] xml) { object[] r = Invoke("EmitirTimbrar", new object[] { usuario, contrasena, idServicio, xml }); return (wsResponseBO)r[0]; }
    }

    [XmlType(Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class wsResponseBO
    {
        public byte[] XML { get; set; }
        /// <summary>
        /// An error reported through isError and message comes back as an ordinary return value;
        /// EmitirTimbrar raises nothing for it, so the caller must inspect these fields.
        /// </summary>
        public bool isError { get; set; }
        public string message { get; set; }
        public string folioUDDI { get; set; }
    }
}
